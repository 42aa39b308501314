/*
 * Supplies the choices Off, Volume flow, Mass flow and Corrected volume flow for selecting which
 * flow is monitored. GetList builds a new EnumItemsList on every call. Each item pairs a list
 * position from 0 to 3 with the uint value of one nested-enum member and a LocalizedString from
 * DeviceModelResources. No state is kept, so repeated calls give equal but separate lists.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FlowMonitoringSelector_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FlowMonitoringSelector_ENUM16_List.FlowMonitoringSelector_Off,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off","e9dd09fd-ede6-b8d5-cb07-b8626657489e", "Off", "no description available", new object[0])),
                new EnumListItem(1, (uint)FlowMonitoringSelector_ENUM16_List.FlowMonitoringSelector_VolumeFlow,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "VolumeFlow","594a7e6b-5a36-2b5b-6106-98ced5cea7f4", "Volume flow", "no description available", new object[0])),
                new EnumListItem(2, (uint)FlowMonitoringSelector_ENUM16_List.FlowMonitoringSelector_MassFlow,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "MassFlow","5d24756d-63e1-c5e9-c20d-c1d9c5a4a912", "Mass flow", "no description available", new object[0])),
                new EnumListItem(3, (uint)FlowMonitoringSelector_ENUM16_List.FlowMonitoringSelector_StdVolumeFlow,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "CorrectedVolumeFlow","c683b8dc-db67-1c30-6072-2c263b0a2a7b", "Corrected volume flow", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The values are not ordered by position. MassFlow is the lowest at 32961, and VolumeFlow
        /// is the highest at 33122. Off is 33004, the same value as ExternalInputSelector_Off and
        /// FFailsafeMode_ActualPFSValue, so a bare 33004 cannot be attributed to one list.
        /// </summary>
        public enum FlowMonitoringSelector_ENUM16_List
            : uint
        {
                    FlowMonitoringSelector_Off = 33004,
                    FlowMonitoringSelector_VolumeFlow = 33122,
                    FlowMonitoringSelector_MassFlow = 32961,
                    FlowMonitoringSelector_StdVolumeFlow = 33093
        }
    }
}
