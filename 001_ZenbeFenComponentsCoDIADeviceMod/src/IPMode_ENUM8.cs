/*
 * Supplies the three IP addressing modes as an EnumItemsList and repeats their codes in a nested
 * uint enum.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class IPMode_ENUM8
		: IEDDEnumerationListProvider
	{
		/// <summary>
		/// Unlike the sibling lists, each entry's code here equals its position (0, 1, 2). Only for
		/// this list can position and code be swapped without a lookup.
		/// </summary>
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 0, new LocalizedString("DeviceModelResources", "FixIP", "6d858c8f-7b75-5b69-5c82-4a556a661069", "Fixe IP", "no description available")),
				new EnumListItem(1, 1, new LocalizedString("DeviceModelResources", "DHCP", "6d858c8f-7954-2654-7276-335251edc619", "DHCP", "no description available")),
				new EnumListItem(2, 2, new LocalizedString("DeviceModelResources", "AutoIP", "bd858c8f-7681-5773-5c82-4a5076623662", "Auto IP", "no description available")),
			}
			);
			return myEnumList;
		}

        public enum IPMode_ENUM8_List : uint
        {
            IPMode_FixeIP = 0,  // 0x00000000
            IPMode_DHCP = 1,  // 0x00000001
            IPMode_AutoIP = 2,  // 0x00000002
        }
	}
}
