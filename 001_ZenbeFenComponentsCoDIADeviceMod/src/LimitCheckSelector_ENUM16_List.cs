/*
 * Offers a choice of which quantity a limit check uses, as a single-select enumeration. GetList
 * returns twelve localized items, and the nested enum names the same raw values for code. Unlike a
 * bit set, a device value here is exactly one of these numbers, not a sum of them.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class LimitCheckSelector_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Returns a new list built from literals on each call; nothing is cached or read from the
        /// device.
        /// </summary>
        public EnumItemsList GetList()
        {
            // The first number of each item is only its position, 0 to 11. The second is the raw
            // value the item stands for, and these are not in order: Off is 33004 while Flow
            // velocity is 708. A raw value of 33435 therefore selects the Totalizer 2 item at
            // position 8.
            EnumItemsList list = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem( 0, 33004, new LocalizedString("DeviceModelResources", "Off", "b6fbd0f7-e9d5-b457-789e-507275605298", "Off", "no description available")),
                new EnumListItem( 1, 33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "234b437d-7fd4-94c3-e716-afc8e4ccc706", "Volume flow", "no description available")),
                new EnumListItem( 2, 32961, new LocalizedString("DeviceModelResources", "MassFlow", "2cf6dd0c-e0db-bdce-d7eb-b1e5e8a6be08", "Mass flow", "no description available")),
                new EnumListItem( 3, 33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "a47c3452-7e41-281b-4d51-324f52060277", "Corrected volume flow", "no description available")),
                new EnumListItem( 4, 708, new LocalizedString("DeviceModelResources", "FlowVelocity", "25583f7c-6038-243b-5508-c4ebd4a6be08", "Flow velocity", "no description available")),
                new EnumListItem( 5, 1132, new LocalizedString("DeviceModelResources", "Conductivity", "0f7a3c71-7949-2c35-6808-c4ebd4a3c107", "Conductivity", "no description available")),
                new EnumListItem( 6, 1407, new LocalizedString("DeviceModelResources", "CorrectedConductivity", "83e9aaf4-dca6-6fa2-b8c8-9e444e3b1a50", "Corrected conductivity", "no description available")),
                new EnumListItem( 7, 33436, new LocalizedString("DeviceModelResources", "TotalizerX_1", "30664b63-813e-3b15-4a01-a6d3e1bfa608", "Totalizer 1", "no description available")),
                new EnumListItem( 8, 33435, new LocalizedString("DeviceModelResources", "TotalizerX_2", "30664b63-813e-3b15-4a03-a6d3e1bfa608", "Totalizer 2", "no description available")),
                new EnumListItem( 9, 33434, new LocalizedString("DeviceModelResources", "TotalizerX_3", "30664b63-813e-3b15-4a05-a6d3e1bfa608", "Totalizer 3", "no description available")),
                new EnumListItem( 10, 33101, new LocalizedString("DeviceModelResources", "Temperature", "216d397d-7554-15cb-ed11-b5d1c9c5bf09", "Temperature", "-")),
                new EnumListItem( 11, 1042, new LocalizedString("DeviceModelResources", "ElectronicTemperature", "82b7a9de-f1ac-8f6c-c2dc-99a04d3d3167", "Electronic temperature", "no description available")),
            });
            
            return list;
        }

        /// <summary>
        /// Pair members with list items by value rather than by name, since some names differ: the
        /// CorrectedVolumeFlow item and LimitCheckSelector_StdVolumeFlow both carry 33093. Every
        /// value is below 65536. A new choice needs the same number added both here and in the
        /// list.
        /// </summary>
        public enum LimitCheckSelector_ENUM16_List : uint
        {
            LimitCheckSelector_Off = 33004,
            LimitCheckSelector_VolumeFlow = 33122,
            LimitCheckSelector_MassFlow = 32961,
            LimitCheckSelector_StdVolumeFlow = 33093,
            LimitCheckSelector_FlowVelocity = 708,
            LimitCheckSelector_Conductivity = 1132,
            LimitCheckSelector_CorrectedConductivity = 1407,
            LimitCheckSelector_Totalizer1Val = 33436,
            LimitCheckSelector_Totalizer2Val = 33435,
            LimitCheckSelector_Totalizer3Val = 33434,
            LimitCheckSelector_Temperature = 33101,
            LimitCheckSelector_ElectronicsTemperature = 1042,
        }
    }
}
