/*
 * Offers five layouts as a single-select enumeration. GetList returns them as localized items, and
 * the nested enum names the same raw values, which all lie between 32770 and 32783.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class MainMeasFormatSelection_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Positions run 0 to 4, but the raw values don't follow them: position 0 is 32771 and
            // position 1 is 32770, so a raw value of 32770 selects 1 bargraph + 1 value.
            EnumItemsList list = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem( 0, 32771, new LocalizedString("DeviceModelResources", "1ValueMaxSize", "5b3d5b31-5ee4-154d-5256-26281b400b67", "1 value, max. size", "-")),
                new EnumListItem( 1, 32770, new LocalizedString("DeviceModelResources", "1Bargraph1Value", "aebdc95f-39c5-0a4a-547b-26153002fa6c", "1 bargraph + 1 value", "-")),
                new EnumListItem( 2, 32773, new LocalizedString("DeviceModelResources", "2Values", "4d4d6173-0884-a8d7-ec09-c4d5c59093f9", "2 values", "-")),
                new EnumListItem( 3, 32776, new LocalizedString("DeviceModelResources", "1ValueLarge2Values", "b56ec561-74f9-0e24-4e7b-2c3bc9f6086c", "1 value large + 2 values", "no description available")),
                new EnumListItem( 4, 32783, new LocalizedString("DeviceModelResources", "4Values", "4d4d6173-0886-a8d7-ec09-c4d5c59293f9", "4 values", "-")),
            });
            
            return list;
        }

        /// <summary>
        /// Some names differ from the item keys: 1ValueLarge2Values matches
        /// MainMeasFormatSelection_2Values1Big, both 32776. When adding a layout, keep the list and
        /// the enum in step by value.
        /// </summary>
        public enum MainMeasFormatSelection_ENUM16_List : uint
        {
            MainMeasFormatSelection_1ValueMaxSize = 32771,
            MainMeasFormatSelection_1ValueBargraph = 32770,
            MainMeasFormatSelection_2Values = 32773,
            MainMeasFormatSelection_2Values1Big = 32776,
            MainMeasFormatSelection_4Values = 32783,
        }
    }
}
