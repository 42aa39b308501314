/*
 * Supplies the three choices Actual value, Defined value and 0 Hz for a failsafe mode setting.
 * GetList creates a fresh EnumItemsList on every call. Each item pairs a list position from 0 to 2
 * with a nested-enum value cast to uint, and with a LocalizedString from DeviceModelResources.
 * Nothing is stored between calls.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FFailsafeMode_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FFailsafeMode_ENUM16_List.FFailsafeMode_ActualPFSValue,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ActualValue","2a3f4d5a-57d2-9ce8-dcf6-8bb3d8d493fa", "Actual value", "-", new object[0])),
                new EnumListItem(1, (uint)FFailsafeMode_ENUM16_List.FFailsafeMode_DefinedPFSValue,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DefinedValue","32564139-5b3d-f6df-ecfc-a997cbb78f0a", "Defined value", "-", new object[0])),
                new EnumListItem(2, (uint)FFailsafeMode_ENUM16_List.FFailsafeMode_NoFrequency,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "0Hz","d8030000-feea-8fa3-bf12-4a5d70312f92", "0 Hz", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// ActualPFSValue is 33004, the same number that the Off members of ExternalInputSelector
        /// and FlowMonitoringSelector use. DefinedPFSValue is 33095 and NoFrequency is 33268.
        /// </summary>
        public enum FFailsafeMode_ENUM16_List
            : uint
        {
                    FFailsafeMode_ActualPFSValue = 33004,
                    FFailsafeMode_DefinedPFSValue = 33095,
                    FFailsafeMode_NoFrequency = 33268
        }
    }
}
