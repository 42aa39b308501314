/*
 * Offers a two-way single choice: device tag (raw value 32851) or free text (32855). GetList
 * returns these as localized items at positions 0 and 1, and the nested enum names the same raw
 * values for code.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class MainMeasDesignationSelector_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList list = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem( 0, 32851, new LocalizedString("DeviceModelResources", "DeviceTag", "213b583b-713b-214d-4132-204edebeacf7", "Device tag", "-")),
                new EnumListItem( 1, 32855, new LocalizedString("DeviceModelResources", "FreeText", "7a465e5c-602a-305e-3b24-35494b1c0e95", "Free text", "-")),
            });
            
            return list;
        }

        /// <summary>
        /// The FreeText item pairs with MainMeasDesignationSelector_DisplayFreeText through the
        /// shared value 32855.
        /// </summary>
        public enum MainMeasDesignationSelector_ENUM16_List : uint
        {
            MainMeasDesignationSelector_DeviceTag = 32851,
            MainMeasDesignationSelector_DisplayFreeText = 32855,
        }
    }
}
