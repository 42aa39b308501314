/*
 * Supplies the three fluctuation levels Slight, Moderate and Strong as a localized choice list.
 * GetList creates a fresh EnumItemsList on each call. Each item links a list position from 0 to 2
 * with a nested-enum value cast to uint and with a LocalizedString from DeviceModelResources. The
 * class holds no state.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FluctuationLevel_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FluctuationLevel_ENUM16_List.FluctuationLevel_FastReading,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Slight","d40aeef6-0bd9-bbe0-c6f6-b4e0d6b19117", "Slight", "no description available", new object[0])),
                new EnumListItem(1, (uint)FluctuationLevel_ENUM16_List.FluctuationLevel_StableReading,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Moderate","35597d5c-fbda-b3d6-c806-c8d3bab99a1b", "Moderate", "no description available", new object[0])),
                new EnumListItem(2, (uint)FluctuationLevel_ENUM16_List.FluctuationLevel_ReverseFlowCompensation,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Strong","396f7874-7d1b-1256-494a-3f49ddafa31a", "Strong", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The member names differ from the labels shown with them. FastReading (255) is labelled
        /// Slight, StableReading (257) is Moderate, and ReverseFlowCompensation (33036) is Strong.
        /// The value 33036 is the same as FFMeasuringMode_PulsatingFlow.
        /// </summary>
        public enum FluctuationLevel_ENUM16_List
            : uint
        {
                    FluctuationLevel_FastReading = 255,
                    FluctuationLevel_StableReading = 257,
                    FluctuationLevel_ReverseFlowCompensation = 33036
        }
    }
}
