/*
 * Supplies a three-item choice list (off, terminal voltage 1, temperature) through GetList,
 * rebuilt on each call. The nested enum mirrors the item codes in the same order.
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
	public class ResetTrackingPointer_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Position 0 carries code 33004, and positions 1 and 2 carry 165 and 164. The codes
			// are in descending order here, so position and code order do not agree.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 33004, new LocalizedString("DeviceModelResources", "Off", "d5f4ca09-fcce-9dd3-e799-3b7e6a6550a4", "Off", "no description available")),
				new EnumListItem(1, 165, new LocalizedString("DeviceModelResources", "TerminalVoltageX_1", "a79b9de4-dab2-8bae-a7b4-28604443206d", "Terminal voltage 1", "no description available")),
				new EnumListItem(2, 164, new LocalizedString("DeviceModelResources", "Temperature", "4a5a4267-5845-2150-4880-126530471f13", "Temperature", "no description available")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Member names differ from the resource keys: ClampingVoltagePointer pairs with
		/// TerminalVoltageX_1 and TemperaturPointer with Temperature. The numeric value is the only
		/// link between a member and its list entry.
		/// </summary>
		public enum ResetTrackingPointer_ENUM16_List:uint
		{
			ResetTrackingPointer_Off = 33004,
			ResetTrackingPointer_ClampingVoltagePointer = 165,
			ResetTrackingPointer_TemperaturPointer = 164,
		}
	}
}
