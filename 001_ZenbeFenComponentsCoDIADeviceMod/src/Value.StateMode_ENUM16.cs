/*
 * Supplies six operating modes as a localized list, rebuilt on each GetList call. Two on/off
 * entries from the 33xxx range are followed by four modes with consecutive codes 180–183. The
 * nested enum names each code in the same order.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Infrastructure.Localization;
using CoDIA.Services;
using CoDIA.Services.CommunicationSessions.MessageAuthorities;
using CoDIA.Services.Extension.EDDDataObjects;
using CoDIA.Services.Extension.EDDDataObjects.Value;
using CoDIA.Services.Messages;
using CoDIA.Services.Messages.Contracts.Codia;
using CoDIA.Services.Messages.Contracts.DataObjects.List;
using CoDIA.Services.Messages.Contracts.Session;
using CoDIA.Services.Messages.Utils.MessageBuilders;
using CoDIA.Services.Messages.Utils.MessageProcessor;
using CoDIA.Services.Responses.DataObjects.List;
using CoDIA.Infrastructure;
using CoDIA.Extension.DataTypes;
using CoDIA.BasicDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class StateMode_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Entries 2–4 are the only ones whose final LocalizedString argument carries real text
			// beginning "PFS-State:". Entry 5 (code 183) falls back to "no description available"
			// like Off and On.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 33004, new LocalizedString("DeviceModelResources", "Off", "7286749f-9971-4253-7998-4a5e675eea2d", "Off", "no description available")),
				new EnumListItem(1, 33006, new LocalizedString("DeviceModelResources", "On", "7286749f-9971-4253-8191-3a7d01f7ea2d", "On", "no description available")),
				new EnumListItem(2, 180, new LocalizedString("DeviceModelResources", "DiagnosticBehavior", "4ee7db0e-09e4-b6ba-dbe7-c3d8c9d3b3e0", "Diagnostic behavior", "PFS-State: Message mode ")),
				new EnumListItem(3, 181, new LocalizedString("DeviceModelResources", "Limit", "dde5c009-07da-b650-7c9f-548344605090", "Limit", "PFS-State: Limit check mode")),
				new EnumListItem(4, 182, new LocalizedString("DeviceModelResources", "FlowDirectionCheck", "1f5e4846-6d36-eb20-eb1c-94dbe7c6bd10", "Flow direction check", "PFS-State: Direction check mode")),
				new EnumListItem(5, 183, new LocalizedString("DeviceModelResources", "Status", "d7e5c714-fae5-b7ca-8793-5f74575957a2", "Status", "no description available")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Member names differ from the resource keys for several modes: Message pairs with
		/// DiagnosticBehavior, LimitCheck with Limit, DirectionCheck with FlowDirectionCheck, and
		/// StateValue with Status.
		/// </summary>
		public enum StateMode_ENUM16_List:uint
		{
			StateMode_Off = 33004,
			StateMode_On = 33006,
			/// <summary>
			/// Codes 180–183 are consecutive and sit at positions 2–5, so within this block code
			/// minus 178 gives the position. That relation does not hold for Off and On.
			/// </summary>
			StateMode_Message = 180,
			StateMode_LimitCheck = 181,
			StateMode_DirectionCheck = 182,
			StateMode_StateValue = 183,
		}
	}
}
