/*
 * Offers mass units as a single-select enumeration. GetList returns seven localized items whose
 * texts include unit symbols such as kg and lb, and the nested enum names the same raw values for
 * code that compares them.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class Mass_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // The first number is only the list position. The raw values for the fixed units run
            // from 1088 to 1095 with gaps. kg (1088) is numerically below g (1089) but comes after
            // it in the list, so a raw value of 1088 selects position 1.
            EnumItemsList list = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem( 0, 1089, new LocalizedString("DeviceModelResources", "Gram", "71806ea2-9679-424b-8593-580f01f1d73f", "g", "no description available")),
                new EnumListItem( 1, 1088, new LocalizedString("DeviceModelResources", "kiloGram", "e3e10099-a17b-2a76-749f-4a7a6a5e4786", "kg", "no description available")),
                new EnumListItem( 2, 1092, new LocalizedString("DeviceModelResources", "Ton", "71807b9f-a36b-3773-8132-ea0f01f1d73f", "t", "no description available")),
                new EnumListItem( 3, 1093, new LocalizedString("DeviceModelResources", "Ounce", "718076a5-a36f-4863-62a7-597266f1d73f", "oz", "no description available")),
                new EnumListItem( 4, 1094, new LocalizedString("DeviceModelResources", "Pound", "7180779f-aa7a-4763-63a1-607d65f1d73f", "lb", "no description available")),
                new EnumListItem( 5, 1095, new LocalizedString("DeviceModelResources", "ShortTon", "c5efe898-a47e-5758-82a0-4a6269614ab3", "STon", "no description available")),
                new EnumListItem( 6, 32774, new LocalizedString("DeviceModelResources", "UserMass", "d2f3efa3-9a7e-3065-86a5-4a6474574a8c", "User mass", "no description available")),
            });
            
            return list;
        }

        public enum Mass_ENUM16_List : uint
        {
            Mass_Gram = 1089,
            Mass_kiloGram = 1088,
            Mass_Ton = 1092,
            Mass_Ounce = 1093,
            Mass_Pound = 1094,
            Mass_ShortTon = 1095,
            /// <summary>
            /// 32774 lies outside the 1088 to 1095 run used by the fixed units, so code should not
            /// assume the mass values are contiguous.
            /// </summary>
            Mass_UserMass = 32774,
        }
    }
}
