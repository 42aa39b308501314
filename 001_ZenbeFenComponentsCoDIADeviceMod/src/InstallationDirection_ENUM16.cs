/*
 * Supplies the two installation directions as an EnumItemsList, each with a numeric code and a
 * localized label. The same codes are repeated in a nested uint enum.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class InstallationDirection_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 32991, new LocalizedString("DeviceModelResources", "FlowWithArrow", "5659345d-7862-31d4-edd5-9aedd5c8b012", "Flow in arrow direction", "no description available")),
				new EnumListItem(1, 32943, new LocalizedString("DeviceModelResources", "FlowAgainstArrow", "49525c5d-6f6b-f258-674b-2bc7d2c0d0e9", "Flow against arrow direction", "no description available")),
			}
			);
			return myEnumList;
		}

        /// <summary>
        /// Match by value, not name: InstallationDirection_Normal = 32991 pairs with FlowWithArrow,
        /// and InstallationDirection_Reverse = 32943 pairs with FlowAgainstArrow.
        /// </summary>
        public enum InstallationDirection_ENUM16_List : uint
        {
            InstallationDirection_Normal = 32991,  // 0x000080DF
            InstallationDirection_Reverse = 32943,  // 0x000080AF
        }
	}
}
