/*
 * Supplies the two choices Fixed value and Calculated value for a forcing setting. GetList builds
 * a new EnumItemsList on each call from a fixed two-item array. Each item pairs its list position
 * with a nested-enum value and a LocalizedString from DeviceModelResources. No state is kept.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class Forcing_ENUM16
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)Forcing_ENUM16_List.Forcing_Fixed,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "FixedVal","b7eb0297-9452-4c7c-7896-4a556a634ba2", "Fixed value", "no description available", new object[0])),
                new EnumListItem(1, (uint)Forcing_ENUM16_List.Forcing_Calculated,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "CalculatedValue","a4eb02fa-0abb-a5e4-db0c-add1e1c5af9d", "Calculated value", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// Fixed is 32903 at position 0 and Calculated is 32822 at position 1, so the numeric order
        /// is the reverse of the list order.
        /// </summary>
        public enum Forcing_ENUM16_List
            : uint
        {
                    Forcing_Fixed = 32903,
                    Forcing_Calculated = 32822
        }
    }
}
