/*
 * Supplies five filter modes: Standard and Dynamic, each with CIP off or on, plus Binomial filter.
 * GetList creates a new EnumItemsList on every call. Each item joins a list position from 0 to 4,
 * a nested-enum value cast to uint, and a LocalizedString from DeviceModelResources. The four CIP
 * items share one description text, while the binomial item uses "no description available". The
 * class holds no state.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FilterMode_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FilterMode_ENUM16_List.FilterMode_StandardCIPOff,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "StandardCIPOff","fe203933-71d6-a7b6-da08-bae1c6beb6df", "Standard CIP off", "The paramtere MID_FlowFilter may have different MIN/MAX values depending on the FilterMode", new object[0])),
                new EnumListItem(1, (uint)FilterMode_ENUM16_List.FilterMode_StandardCIPOn,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "StandardCIPOn","061f58cc-13cf-9bd7-c715-b0ded7b095e5", "Standard CIP on", "The paramtere MID_FlowFilter may have different MIN/MAX values depending on the FilterMode", new object[0])),
                new EnumListItem(2, (uint)FilterMode_ENUM16_List.FilterMode_DynamicCIPOff,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DynamicCIPOff","0b3d4fe3-0bcf-8cdc-c50d-c6d9d1978ccb", "Dynamic CIP off", "The paramtere MID_FlowFilter may have different MIN/MAX values depending on the FilterMode", new object[0])),
                new EnumListItem(3, (uint)FilterMode_ENUM16_List.FilterMode_DynamicCIPOn,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DynamicCIPOn","2ad6e8eb-04b4-c1d1-b819-c2d3b19d93ca", "Dynamic CIP on", "The paramtere MID_FlowFilter may have different MIN/MAX values depending on the FilterMode", new object[0])),
                new EnumListItem(4, (uint)FilterMode_ENUM16_List.FilterMode_Binomial,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "BinomialFilter","d1c803eb-14dd-b1c4-c1e1-c2eae2b9b3a4", "Binomial filter", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// All five values lie in 940 to 944, but within each Standard or Dynamic pair the off and
        /// on values are swapped against the list order. Position 0 (StandardCIPOff) is 941 and
        /// position 1 (StandardCIPOn) is 940. Likewise DynamicCIPOff is 943 and DynamicCIPOn is
        /// 942. Binomial is 944 at position 4.
        /// </summary>
        public enum FilterMode_ENUM16_List
            : uint
        {
                    FilterMode_StandardCIPOff = 941,
                    FilterMode_StandardCIPOn = 940,
                    FilterMode_DynamicCIPOff = 943,
                    FilterMode_DynamicCIPOn = 942,
                    FilterMode_Binomial = 944
        }
    }
}
