/*
 * Supplies the choices Off, Alarm, Warning and Logbook entry only for an event-class setting that
 * uses small numbers. GetList creates a new EnumItemsList on each call. Each item pairs its list
 * position with a member of the nested enum, cast to uint, and a LocalizedString from
 * DeviceModelResources. The class holds no state.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class EventClass_ENUM8
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)EventClass_ENUM8_List.EventClass_ClassDisabled,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off","cdf7d602-fade-a5c9-bc9e-4c82742e56a4", "Off", "no description available", new object[0])),
                new EnumListItem(1, (uint)EventClass_ENUM8_List.EventClass_ClassAlarm,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Alarm","de03c9dd-03e0-c8d0-569e-4c82742b5992", "Alarm", "no description available", new object[0])),
                new EnumListItem(2, (uint)EventClass_ENUM8_List.EventClass_ClassWarning,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Warning","dafed804-f5d6-b7d5-c408-bae974414ea3", "Warning", "no description available", new object[0])),
                new EnumListItem(3, (uint)EventClass_ENUM8_List.EventClass_ClassRemark,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "LogbookEntryOnly","1d764275-e2ee-bdc5-c50e-b7c7e2b0c418", "Logbook entry only", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// List position and value agree only for Off (0 at 0) and Warning (2 at 2). Alarm at
        /// position 1 carries 3, and the remark item at position 3 carries 1. Alarm 3 and Warning 2
        /// are the same numbers that EventClassAlarmWarning_ENUM8 uses.
        /// </summary>
        public enum EventClass_ENUM8_List
            : uint
        {
                    EventClass_ClassDisabled = 0,
                    EventClass_ClassAlarm = 3,
                    EventClass_ClassWarning = 2,
                    EventClass_ClassRemark = 1
        }
    }
}
