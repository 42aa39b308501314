/*
 * Supplies the three failsafe choices for a HART input as an EnumItemsList, pairing each position
 * with a numeric code and a localized label. The same codes are repeated in a nested uint enum.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class HartInputFailsafeMode_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 248, new LocalizedString("DeviceModelResources", "Alarm", "d6cff4e5-1df2-98d7-dbdf-cad1d9bf25ad", "Alarm", "no description available")),
				new EnumListItem(1, 33060, new LocalizedString("DeviceModelResources", "LastValidValue", "4b265659-7558-f31d-4a80-39d5c69e8621", "Last valid value", "-")),
				new EnumListItem(2, 32845, new LocalizedString("DeviceModelResources", "DefinedValue", "1b355b4e-7e4c-f62a-436f-2a37d3c78a0d", "Defined value", "-")),
			}
			);
			return myEnumList;
		}

        /// <summary>
        /// Match by value: HartInputFailsafeMode_Error = 248 pairs with the Alarm entry, and
        /// HartInputFailsafeMode_LastValue = 33060 pairs with LastValidValue.
        /// </summary>
        public enum HartInputFailsafeMode_ENUM16_List : uint
        {
            HartInputFailsafeMode_Error = 248,  // 0x000000F8
            HartInputFailsafeMode_LastValue = 33060,  // 0x00008124
            HartInputFailsafeMode_DefinedValue = 32845,  // 0x0000804D
        }
	}
}
