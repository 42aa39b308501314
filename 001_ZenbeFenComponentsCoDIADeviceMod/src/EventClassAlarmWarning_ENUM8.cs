/*
 * Supplies the two choices Alarm and Warning for an event-class setting. GetList builds a new
 * EnumItemsList on every call from a fixed array. Each item pairs its list position with the uint
 * value of a member of the nested enum and a LocalizedString taken from the DeviceModelResources
 * set. The class keeps no state, so calls can come in any order.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class EventClassAlarmWarning_ENUM8
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)EventClassAlarmWarning_ENUM8_List.EventClassAlarmWarning_ClassAlarm,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Alarm","42654469-d9eb-b7b8-f2d4-c9ddcab8bee0", "Alarm", "no description available", new object[0])),
                new EnumListItem(1, (uint)EventClassAlarmWarning_ENUM8_List.EventClassAlarmWarning_ClassWarning,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Warning","355b336e-4855-2620-f2ea-beeec6b4cd07", "Warning", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The numbers run opposite to the list positions. Alarm sits at position 0 with value 3,
        /// and Warning sits at position 1 with value 2.
        /// </summary>
        public enum EventClassAlarmWarning_ENUM8_List
            : uint
        {
                    EventClassAlarmWarning_ClassAlarm = 3,
                    EventClassAlarmWarning_ClassWarning = 2
        }
    }
}
