/*
 * Supplies the selectable volume units. GetList builds an EnumItemsList of 22 items, each with a
 * position from 0 to 21, a numeric unit code and a localized label, and the nested
 * Volume_ENUM16_List declares the same 22 codes under names. The list and the enum are linked only
 * by the repeated numbers, so adding, removing or renumbering a unit means changing both in the
 * same order. Each code appears once in this list, although some numbers also occur in other lists
 * of the namespace, such as 32807 in the user-level list.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// Keeps no state, so GetList yields the same contents on every call.
    /// </summary>
    public class Volume_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Positions follow display order rather than code order. For example, position 2 (m³)
            // has 1034 while position 0 (cm³) has 1571. Positions 6, 12, 16, 18, 19, 20 and 21 use
            // codes above 32800, and all other items have codes between 1034 and 1648.
            EnumItemsList enumItemsList = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem(0, 1571u, new LocalizedString("DeviceModelResources", "cubiccentiMeter", "5c5971ee-fbf6-a7d6-d9f8-b5ebe9cd8003", "cm³", "no description available", new object[0])),
                new EnumListItem(1, 1035u, new LocalizedString("DeviceModelResources", "cubicdeciMeter", "4b01ebf2-0ee3-aed0-dafb-b3dbb7adbf12", "dm³", "no description available", new object[0])),
                new EnumListItem(2, 1034u, new LocalizedString("DeviceModelResources", "cubicMeter", "e8f0f5f2-e5e6-b9d2-e87f-5083666d459b", "m³", "no description available", new object[0])),
                new EnumListItem(3, 1040u, new LocalizedString("DeviceModelResources", "milliLiter", "dcfaf8f8-eede-c3d5-ee7e-5483666d45a5", "ml", "no description available", new object[0])),
                new EnumListItem(4, 1038u, new LocalizedString("DeviceModelResources", "Liter", "738e8c8f-8175-5769-8591-377875605838", "l", "no description available", new object[0])),
                new EnumListItem(5, 1041u, new LocalizedString("DeviceModelResources", "hectoLiter", "d8f101fe-e9da-badd-f47e-5483666d45a0", "hl", "no description available", new object[0])),
                new EnumListItem(6, 32805u, new LocalizedString("DeviceModelResources", "megaLiter", "daefd8f8-17d6-bc65-5f9b-5f74735a539d", "Ml Mega", "Mega Liter Unit", new object[0])),
                new EnumListItem(7, 1572u, new LocalizedString("DeviceModelResources", "acreFoot", "d8d4fbfe-0b6f-5569-59a1-5a83605c49aa", "af", "no description available", new object[0])),
                new EnumListItem(8, 1043u, new LocalizedString("DeviceModelResources", "cubicFoot", "d5f7efd5-08f0-b96d-7678-5a7e755a49ad", "ft³", "no description available", new object[0])),
                new EnumListItem(9, 1570u, new LocalizedString("DeviceModelResources", "fluidOunce", "df04f5f3-eaed-c6d0-dc81-607d6460459e", "fl oz (us)", "no description available", new object[0])),
                new EnumListItem(10, 1048u, new LocalizedString("DeviceModelResources", "Gallon", "e18e8c8f-7c6d-4f70-82a0-4a56626752a7", "gal (us)", "no description available", new object[0])),
                new EnumListItem(11, 1648u, new LocalizedString("DeviceModelResources", "kiloGallon", "dcfafbd6-02e1-bbe2-c893-577b706945a3", "kgal (us)", "no description available", new object[0])),
                new EnumListItem(12, 32806u, new LocalizedString("DeviceModelResources", "megaGallon", "d8f5edd6-04dd-b6d4-c893-577b706945a5", "Mgal (us)", "no description available", new object[0])),
                new EnumListItem(13, 1051u, new LocalizedString("DeviceModelResources", "BarrelOil", "e501f1fb-c6d6-c176-789e-3a786d5a2899", "bbl (us;oil)", "no description available", new object[0])),
                new EnumListItem(14, 1052u, new LocalizedString("DeviceModelResources", "BarrelLiquid", "d2d0ed02-e9d2-c1c2-e110-ace1d6704f9c", "bbl (us;liq.)", "no description available", new object[0])),
                new EnumListItem(15, 1641u, new LocalizedString("DeviceModelResources", "BarrelFederal", "dfedcef0-e9df-bae2-be04-95d9d7c1c499", "bbl (us;beer)", "barrel (U.S. federal or beer) = 31 gal, ", new object[0])),
                new EnumListItem(16, 32808u, new LocalizedString("DeviceModelResources", "BarrelTank", "d401fef4-e3c1-b6e4-e39e-3f706f66457a", "bbl (us;tank)", "no description available", new object[0])),
                new EnumListItem(17, 1049u, new LocalizedString("DeviceModelResources", "ImperialGallon", "51fcebd8-ebe9-b8db-eefc-b8c2a9c8be14", "gal (imp)", "no description available", new object[0])),
                new EnumListItem(18, 32807u, new LocalizedString("DeviceModelResources", "megaImperialGallon", "24516543-734c-1642-3007-bcbde0d4ac17", "Mgal (imp)", "no description available", new object[0])),
                new EnumListItem(19, 32810u, new LocalizedString("DeviceModelResources", "ImperialBarrelFederal", "3a671556-5551-2b37-3860-f94e26233714", "bbl (imp;beer)", "barrel (Imperial federal or beer) ", new object[0])),
                new EnumListItem(20, 32809u, new LocalizedString("DeviceModelResources", "ImperialBarrelOil", "4b6d4165-3a42-09d6-f501-bee4a4c89a0c", "bbl (imp;oil)", "no description available", new object[0])),
                new EnumListItem(21, 32803u, new LocalizedString("DeviceModelResources", "UserVolume", "e6f3fee5-f9eb-bde3-cea1-57846e60458d", "User vol.", "no description available", new object[0]))
            });
            // The returned list holds all 22 items in the order written above, and nothing here
            // sorts or filters them.
            return enumItemsList;
        }

        /// <summary>
        /// Member order matches list order, and casting a member to uint gives the code at the
        /// matching position. For example, (uint)Volume_Liter is 1038, the code at position 4.
        /// </summary>
        public enum Volume_ENUM16_List : uint
        {
            Volume_cubiccentiMeter = 1571u,
            Volume_cubicdeciMeter = 1035u,
            Volume_cubicMeter = 1034u,
            Volume_milliLiter = 1040u,
            Volume_Liter = 1038u,
            Volume_hectoLiter = 1041u,
            Volume_megaLiter = 32805u,
            Volume_acreFoot = 1572u,
            Volume_cubicFoot = 1043u,
            Volume_fluidOunce = 1570u,
            Volume_Gallon = 1048u,
            Volume_kiloGallon = 1648u,
            Volume_megaGallon = 32806u,
            Volume_BarrelOil = 1051u,
            Volume_BarrelLiquid = 1052u,
            Volume_BarrelFederal = 1641u,
            Volume_BarrelTank = 32808u,
            Volume_ImperialGallon = 1049u,
            /// <summary>
            /// Uses the same number, 32807, as UserLevel_Production. Because each nested enum is a
            /// separate type, a raw uint alone does not show which list it belongs to.
            /// </summary>
            Volume_megaImperialGallon = 32807u,
            /// <summary>
            /// Declared before ImperialBarrelOil despite having the higher code, 32810, which
            /// mirrors the order of positions 19 and 20 in the list.
            /// </summary>
            Volume_ImperialBarrelFederal = 32810u,
            Volume_ImperialBarrelOil = 32809u,
            /// <summary>
            /// Has the lowest code above 32800 in this list, yet sits last at position 21.
            /// </summary>
            Volume_UserVolume = 32803u
        }
    }
}
