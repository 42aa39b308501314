/*
 * Supplies six diagnostic categories for filtering: All, Failure (F), Function check (C), Out of
 * specification (S), Maintenance required (M) and Information (I). GetList returns a new
 * EnumItemsList on each call. Each item ties its list position from 0 to 5 to the uint value of a
 * nested-enum member and a LocalizedString from DeviceModelResources. Nothing is kept between
 * calls.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class FilterOptions_ENUM8
        : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            EnumItemsList eDDEnumerationItems
                = new EnumItemsList(
                    new IEnumListItem[] {
                new EnumListItem(0, (uint)FilterOptions_ENUM8_List.FilterOptions_CategoryAll,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "All","e1f813c0-12ec-abb4-ed12-4a52625f459f", "All", "no description available", new object[0])),
                new EnumListItem(1, (uint)FilterOptions_ENUM8_List.FilterOptions_CategoryF,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Failure","e1f813c5-05c6-addc-ed1b-bcb7625f459f", "Failure (F)", "no description available", new object[0])),
                new EnumListItem(2, (uint)FilterOptions_ENUM8_List.FilterOptions_CategoryC,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "FunctionCheck","456413c2-05c6-c1e1-e41a-b3c1d0a2ad05", "Function check (C)", "no description available", new object[0])),
                new EnumListItem(3, (uint)FilterOptions_ENUM8_List.FilterOptions_CategoryS,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "OutOfSpecification","4b5c7447-6e3f-30e7-d00c-9dc2c7c2ae06", "Out of specification (S)", "no description available", new object[0])),
                new EnumListItem(4, (uint)FilterOptions_ENUM8_List.FilterOptions_CategoryM,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "MaintenanceRequired","345e8442-6e40-1341-ef1a-afc0c3cda805", "Maintenance required (M)", "no description available", new object[0])),
                new EnumListItem(5, (uint)FilterOptions_ENUM8_List.FilterOptions_CategoryI,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "InformationX_I","3a585cc8-05c9-bad9-f018-b7b3d6c8b40e", "Information (I)", "no description available", new object[0]))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// The values in list order are 255, 0, 8, 12, 4 and 16. CategoryF is 0 and CategoryS is
        /// 12, which is not a single bit, so these act as whole codes rather than flags. The class
        /// also implements the plain enumeration interface, not the bit-enumeration one. The
        /// largest value is 255, which still fits in 8 bits.
        /// </summary>
        public enum FilterOptions_ENUM8_List
            : uint
        {
                    FilterOptions_CategoryAll = 255,
                    FilterOptions_CategoryF = 0,
                    FilterOptions_CategoryC = 8,
                    FilterOptions_CategoryS = 12,
                    FilterOptions_CategoryM = 4,
                    FilterOptions_CategoryI = 16
        }
    }
}
