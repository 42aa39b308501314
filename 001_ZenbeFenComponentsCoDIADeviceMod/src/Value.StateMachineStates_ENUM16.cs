/*
 * Supplies a three-state status list of ok, busy and not ok, rebuilt on every GetList call. The
 * nested enum names the same codes in list order.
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
	public class StateMachineStates_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Positions 0–2 carry codes 33005, 33242 and 32995, which are not in numeric order.
			// Only the Busy entry has "no description available" as its last argument; the other
			// two have "-".
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 33005, new LocalizedString("DeviceModelResources", "Ok", "c1d1d3e0-0474-4c72-7885-5f70755d5e8c", "Ok", "-")),
				new EnumListItem(1, 33242, new LocalizedString("DeviceModelResources", "Busy", "b4fbe70b-f7b6-c1e5-f185-5f70755d5e8c", "Busy", "no description available")),
				new EnumListItem(2, 32995, new LocalizedString("DeviceModelResources", "NotOK", "c0f5e8e0-e3d3-9ae1-ecd4-aa70755d5e8c", "Not ok", "-")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Values equal the list codes above. A caller reading a raw state can cast it here, but a
		/// code outside these three has no member.
		/// </summary>
		public enum StateMachineStates_ENUM16_List:uint
		{
			StateMachineStates_OK = 33005,
			StateMachineStates_Busy = 33242,
			StateMachineStates_NotOK = 32995,
		}
	}
}
