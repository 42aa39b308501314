/*
 * Supplies a two-item list of separator characters, point and comma, built anew on each GetList
 * call. The nested enum names both codes.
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
	public class SeparationCharacterSelector_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// The default display text is the character itself ("." or ","), not a word. The
			// resource keys Point and Comma name the items.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 33025, new LocalizedString("DeviceModelResources", "Point", "2262637e-02ef-c0b9-dae3-ccd9d2e0a0fe", ".", "-")),
				new EnumListItem(1, 32832, new LocalizedString("DeviceModelResources", "Comma", "2266626b-02ef-c0b9-dad6-ccddd1cda0f1", ",", "-")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Values match the codes above, 33025 for point and 32832 for comma, in the same order as
		/// the list.
		/// </summary>
		public enum SeparationCharacterSelector_ENUM16_List:uint
		{
			SeparationCharacterSelector_Point = 33025,
			SeparationCharacterSelector_Comma = 32832,
		}
	}
}
