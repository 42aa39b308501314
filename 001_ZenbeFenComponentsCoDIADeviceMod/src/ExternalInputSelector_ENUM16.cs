/*
 * Supplies the choices Off, Density and Temperature for selecting an external input. GetList
 * creates a new EnumItemsList on every call. Each item ties a list position from 0 to 2 to a
 * nested-enum value cast to uint, and to a LocalizedString from DeviceModelResources. No state is
 * kept.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class ExternalInputSelector_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)ExternalInputSelector_ENUM16_List.ExternalInputSelector_Off,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off","d206f4e0-08bb-b0c3-ee0d-3e746d4f52b4", "Off", "no description available", new object[0])),
                new EnumListItem(1, (uint)ExternalInputSelector_ENUM16_List.ExternalInputSelector_Density,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Density","477ff4d5-07c3-c4dd-fc20-9db8d2bdc51e", "Density", "no description available", new object[0])),
                new EnumListItem(2, (uint)ExternalInputSelector_ENUM16_List.ExternalInputSelector_Temperature,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Temperature","3873654b-7924-364f-6d6d-b2e9dfb4b109", "Temperature", "-", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The values are not in list order. Off is 33004, Density is the lowest at 32850, and
        /// Temperature is 33101. Off shares 33004 with FFailsafeMode_ActualPFSValue and
        /// FlowMonitoringSelector_Off, so the number alone does not tell which list a value came
        /// from.
        /// </summary>
        public enum ExternalInputSelector_ENUM16_List
            : uint
        {
                    ExternalInputSelector_Off = 33004,
                    ExternalInputSelector_Density = 32850,
                    ExternalInputSelector_Temperature = 33101
        }
    }
}
