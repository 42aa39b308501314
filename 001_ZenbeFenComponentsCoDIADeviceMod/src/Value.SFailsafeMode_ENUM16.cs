/*
 * Supplies a three-choice list of actual status, open and closed, built fresh on each GetList
 * call. The nested enum names the same codes in list order.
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
	public class SFailsafeMode_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Code 33004 here is labelled ActualStatus, while other providers in this namespace
			// use the same 33004 for Off. A code's meaning therefore depends on which provider's
			// list it is read against.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 33004, new LocalizedString("DeviceModelResources", "ActualStatus", "35558466-10e6-a3d2-b8fa-bec5c5d88503", "Actual status", "no description available")),
				new EnumListItem(1, 32988, new LocalizedString("DeviceModelResources", "Open", "cfdc0bf6-0ad0-7fe3-dc06-4a6278613190", "Open", "-")),
				new EnumListItem(2, 32834, new LocalizedString("DeviceModelResources", "Closed", "cfd00701-0fd6-94d2-ba04-b9d5ddc53190", "Closed", "-")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// The Switch prefix on two members does not appear in their resource keys (Open, Closed);
		/// the values are the link.
		/// </summary>
		public enum SFailsafeMode_ENUM16_List:uint
		{
			SFailsafeMode_ActualStatus = 33004,
			SFailsafeMode_SwitchOpen = 32988,
			SFailsafeMode_SwitchClosed = 32834,
		}
	}
}
