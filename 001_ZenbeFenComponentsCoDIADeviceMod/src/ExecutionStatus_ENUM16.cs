/*
 * Supplies the four execution states Ready, Busy, Failed and Not done as a localized choice list.
 * GetList builds a fresh EnumItemsList on every call. Each item links a list position from 0 to 3
 * to the uint value of one nested-enum member and to a LocalizedString from the
 * DeviceModelResources set. No state is shared, so the order of calls does not matter.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class ExecutionStatus_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)ExecutionStatus_ENUM16_List.ExecutionStatus_Ready,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ready","c510faeb-0adb-9af1-74a6-6082603c5492", "Ready", "no description available", new object[0])),
                new EnumListItem(1, (uint)ExecutionStatus_ENUM16_List.ExecutionStatus_Busy,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Busy","daf5dd0f-18f3-3678-74a6-6082602c64a4", "Busy", "no description available", new object[0])),
                new EnumListItem(2, (uint)ExecutionStatus_ENUM16_List.ExecutionStatus_failed,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "VerificFailed","32fb00f8-fadf-a8e1-da10-c3c8c1b9bc00", "Failed", "no description available", new object[0])),
                new EnumListItem(3, (uint)ExecutionStatus_ENUM16_List.ExecutionStatus_NotDone,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NotDone","a5060afe-04c8-a5ec-b816-cee760385ea5", "Not done", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The values are not sorted by list position. Ready (33245) comes before Busy (33242), and
        /// ExecutionStatus_failed is 275, far below the other three, so no range check over the
        /// values can assume they are contiguous.
        /// </summary>
        public enum ExecutionStatus_ENUM16_List
            : uint
        {
                    ExecutionStatus_Ready = 33245,
                    ExecutionStatus_Busy = 33242,
                    ExecutionStatus_failed = 275,
                    ExecutionStatus_NotDone = 33161
        }
    }
}
