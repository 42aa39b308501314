/*
 * Supplies the six fieldbus types a device can report: no fieldbus, HART and MODBUS, each with and
 * without a bootloader. GetList builds a new EnumItemsList on each call. Each of the six items
 * pairs its list position from 0 to 5 with the uint value of a nested-enum member and a
 * LocalizedString from DeviceModelResources. No state is shared, so the list can be requested at
 * any time.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FieldbusType_ENUM8
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FieldbusType_ENUM8_List.FieldbusType_FieldbusNone,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NoFieldbus","53f8d715-17c5-bbc2-e7d7-9addd2bba609", "No Fieldbus", "no description available", new object[0])),
                new EnumListItem(1, (uint)FieldbusType_ENUM8_List.FieldbusType_FieldbusHART,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "HART","dff8d1e6-fab4-bbbc-b9e3-857866574493", "HART", "no description available", new object[0])),
                new EnumListItem(2, (uint)FieldbusType_ENUM8_List.FieldbusType_FieldbusModbus,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "MODBUS","dff8d615-0dc2-d1e7-d7de-80bca8ac9793", "MODBUS", "no description available", new object[0])),
                new EnumListItem(3, (uint)FieldbusType_ENUM8_List.FieldbusType_FieldbusNoneBootLoader,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NoFieldbusAndBootloader","aebbb3ca-e18f-70ba-4a7b-f0293620eb75", "No Fieldbus &  bootloader", "no description available", new object[0])),
                new EnumListItem(4, (uint)FieldbusType_ENUM8_List.FieldbusType_FieldbusHARTBootLoader,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "HART_AndBootloader","a3a68539-4f14-df52-4c48-ec573c281967", "HART & bootloader", "no description available", new object[0])),
                new EnumListItem(5, (uint)FieldbusType_ENUM8_List.FieldbusType_FieldbusModbusBootLoader,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "MODBUS_AndBootloader","b9d7a5c3-c06c-863d-0e60-e15b17091567", "MODBUS & bootloader", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// Each bootloader member equals its counterpart plus 128: None 0 becomes 128, HART 1
        /// becomes 129, and Modbus 4 becomes 132. The values are not consecutive, because 2 and 3
        /// have no member. This provider uses the plain enumeration interface, so the list holds
        /// only these exact six numbers.
        /// </summary>
        public enum FieldbusType_ENUM8_List
            : uint
        {
                    FieldbusType_FieldbusNone = 0,
                    FieldbusType_FieldbusHART = 1,
                    FieldbusType_FieldbusModbus = 4,
                    FieldbusType_FieldbusNoneBootLoader = 128,
                    FieldbusType_FieldbusHARTBootLoader = 129,
                    FieldbusType_FieldbusModbusBootLoader = 132
        }
    }
}
