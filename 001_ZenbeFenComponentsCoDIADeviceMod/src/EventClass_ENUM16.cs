/*
 * Supplies the four choices Off, Alarm, Warning and Logbook entry only for an event-class setting.
 * GetList allocates a new EnumItemsList on each call. Every item joins a list position from 0 to
 * 3, the uint value of one member of the nested enum, and a LocalizedString. That LocalizedString
 * is built from the resource set name, a key, a GUID-formatted identifier, English text, a
 * description and an empty argument array. Nothing is cached or shared between calls.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class EventClass_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)EventClass_ENUM16_List.EventClass_ClassDisabled,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off","cdf7d602-fade-a5c9-bc9e-4c82742e56a4", "Off", "no description available", new object[0])),
                new EnumListItem(1, (uint)EventClass_ENUM16_List.EventClass_ClassAlarm,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Alarm","de03c9dd-03e0-c8d0-569e-4c82742b5992", "Alarm", "no description available", new object[0])),
                new EnumListItem(2, (uint)EventClass_ENUM16_List.EventClass_ClassWarning,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Warning","dafed804-f5d6-b7d5-c408-bae974414ea3", "Warning", "no description available", new object[0])),
                new EnumListItem(3, (uint)EventClass_ENUM16_List.EventClass_ClassRemark,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "LogbookEntryOnly","1d764275-e2ee-bdc5-c50e-b7c7e2b0c418", "Logbook entry only", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The keys and identifiers are the same as in EventClass_ENUM8, but every number differs.
        /// For example, Alarm is 33299 here and 3 there. A raw value therefore cannot be cast
        /// across the two enums: 3 names no member of this one.
        /// </summary>
        public enum EventClass_ENUM16_List
            : uint
        {
                    EventClass_ClassDisabled = 33298,
                    EventClass_ClassAlarm = 33299,
                    EventClass_ClassWarning = 33297,
                    EventClass_ClassRemark = 185
        }
    }
}
