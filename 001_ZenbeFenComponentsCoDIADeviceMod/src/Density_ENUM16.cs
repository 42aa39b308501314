/*
 * Supplies the density units a user can choose from, as a list of twenty entries. The nested
 * enumeration assigns each unit a uint code. GetList pairs every code with a zero-based position
 * and a localized label such as "kg/m³" or "lb/bbl (us;oil)" and wraps them in an EnumItemsList.
 * Positions follow the declared order, 0 through 19, but the codes follow no order, so a position
 * cannot be turned into a code arithmetically; only the built list maps one to the other.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// Implements IEDDEnumerationListProvider through its single method GetList and has no fields.
    /// </summary>
    public class Density_ENUM16 : IEDDEnumerationListProvider
    {        
        /// <summary>
        /// Each member has an explicit code, so reordering members leaves their codes unchanged.
        /// The positions in GetList, however, are literal numbers and must be renumbered by hand to
        /// stay in sequence.
        /// </summary>
        public enum Density_ENUM16_List : uint
        {
            /// <summary>
            /// The metric group uses codes between 1097 and 1103 with gaps, and its declared order
            /// is not numeric: g/cm³ (1100) comes first at position 0, while kg/m³ (1097) sits at
            /// position 4.
            /// </summary>
            Density_Gram_per_cubiccentiMeter = 1100,
            Density_Gram_per_cubicMeter = 1101,
            Density_kiloGram_per_cubicdeciMeter = 1099,
            /// <summary>
            /// kg/l (1103, position 3) and kg/dm³ (1099, position 2) stay separate entries with
            /// distinct codes, even though their labels describe the same magnitude.
            /// </summary>
            Density_kiloGram_per_Liter = 1103,
            Density_kiloGram_per_cubicMeter = 1097,
            /// <summary>
            /// The SD entries at positions 5 to 7 take consecutive codes 1628, 1629 and 1630, and
            /// the code rises with the temperature in the label: SD4°C, SD15°C, SD20°C.
            /// </summary>
            Density_SD4degC = 1628,
            Density_SD15degC = 1629,
            Density_SD20degC = 1630,
            /// <summary>
            /// The SG entries at positions 8 to 10 run the other way: SG4°C is 32833, SG15°C is
            /// 32832 and SG20°C is 32831, so the code falls as the labelled temperature rises.
            /// </summary>
            Density_SG4degC = 32833,
            Density_SG15degC = 32832,
            Density_SG20degC = 32831,
            /// <summary>
            /// Pound-based units start at position 11. lb/ft³ (1107) and lb/gal (us) (1108) sit in
            /// the same low code range as the metric units, while the barrel units use codes from
            /// 32834 upward.
            /// </summary>
            Density_PoundPerCubicfoot = 1107,
            Density_PoundPerGallon = 1108,
            /// <summary>
            /// The four US barrel members are not declared in code order: liquid 32836, federal
            /// 32835, oil 32837 and tank 32834 take positions 13 to 16 in that declared order.
            /// </summary>
            Density_PoundPerBarrelLiquid = 32836,
            /// <summary>
            /// This member's label text reads "lb/bbl (us;beer)", so the member name and the shown
            /// unit text use different words.
            /// </summary>
            Density_PoundPerBarrelFederal = 32835,
            Density_PoundPerBarrelOil = 32837,
            Density_PoundPerBarrelTank = 32834,
            /// <summary>
            /// lb/gal (imp) at position 17 uses code 1430, which lies outside both the 1097–1108
            /// block and the 32834–32839 block.
            /// </summary>
            Density_PoundPerImpGallon = 1430,
            /// <summary>
            /// The two imperial barrel units close the list at positions 18 and 19 with codes 32838
            /// and 32839. This member spells "imp" in lower case, and its resource key repeats that
            /// same spelling; its label text is "lb/bbl (imp;beer)".
            /// </summary>
            Density_PoundPerimpBarrelFederal = 32838,
            Density_PoundPerImpBarrelOil = 32839
        }

        /// <summary>
        /// Builds all twenty entries in one array initializer and wraps them in an EnumItemsList.
        /// It takes no arguments and reads no state, so every call returns an equivalent list.
        /// </summary>
        public EnumItemsList GetList()
        {
            // Each LocalizedString is built from the "DeviceModelResources" set, a key, an
            // identifier string, the unit text and a description. In every entry here the key is
            // the member name without its "Density_" prefix, and the description is always "no
            // description available". Example: position 9 yields code 32832 with the text
            // "SG15°C".
            EnumItemsList enumList = new EnumItemsList(
                new IEnumListItem[] 
                    { 
                        new EnumListItem(
                            0,
                            (uint)Density_ENUM16_List.Density_Gram_per_cubiccentiMeter, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Gram_per_cubiccentiMeter", 
                                "9eaec3f1-c4a6-2932-4359-393d490df496", 
                                "g/cm³", 
                                "no description available")),
                        new EnumListItem(
                            1,
                            (uint)Density_ENUM16_List.Density_Gram_per_cubicMeter, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Gram_per_cubicMeter", 
                                "4653626c-5c31-1e25-454d-3348e0a7af15", 
                                "g/m³", 
                                "no description available")),
                        new EnumListItem(
                            2,
                            (uint)Density_ENUM16_List.Density_kiloGram_per_cubicdeciMeter, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "kiloGram_per_cubicdeciMeter", 
                                "a5becbef-cb8b-8b83-bab0-9c95461c1587", 
                                "kg/dm³", 
                                "no description available")),
                        new EnumListItem(
                            3,
                            (uint)Density_ENUM16_List.Density_kiloGram_per_Liter, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "kiloGram_per_Liter", 
                                "435a4d85-6829-2844-5355-c9dfb5baad0d", 
                                "kg/l", 
                                "no description available")),
                        new EnumListItem(
                            4,
                            (uint)Density_ENUM16_List.Density_kiloGram_per_cubicMeter, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "kiloGram_per_cubicMeter", 
                                "b8a5d6f2-6440-2023-5a4d-2658301d1959", 
                                "kg/m³", 
                                "no description available")),
                        new EnumListItem(
                            5,
                            (uint)Density_ENUM16_List.Density_SD4degC, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "SD4degC", 
                                "d5ef03ec-945f-2738-7797-5252603c206e", 
                                "SD4°C", 
                                "no description available")),
                        new EnumListItem(
                            6,
                            (uint)Density_ENUM16_List.Density_SD15degC, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "SD15degC", 
                                "a2bf000f-fba2-2735-4896-507644482f7e", 
                                "SD15°C", 
                                "no description available")),
                        new EnumListItem(
                            7,
                            (uint)Density_ENUM16_List.Density_SD20degC, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "SD20degC", 
                                "a3ba000f-fba2-2736-4396-507644482f7e", 
                                "SD20°C", 
                                "no description available")),
                        new EnumListItem(
                            8,
                            (uint)Density_ENUM16_List.Density_SG4degC, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "SG4degC", 
                                "d5ef03ec-945f-2a38-7797-5252603c236e", 
                                "SG4°C", 
                                "no description available")),
                        new EnumListItem(
                            9,
                            (uint)Density_ENUM16_List.Density_SG15degC, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "SG15degC", 
                                "a2bf000f-fba2-2a35-4896-507644482f81", 
                                "SG15°C", 
                                "no description available")),
                        new EnumListItem(
                            10,
                            (uint)Density_ENUM16_List.Density_SG20degC, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "SG20degC", 
                                "a3ba000f-fba2-2a36-4396-507644482f81", 
                                "SG20°C", 
                                "no description available")),
                        new EnumListItem(
                            11,
                            (uint)Density_ENUM16_List.Density_PoundPerCubicfoot, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerCubicfoot", 
                                "50506b7c-6a40-213e-f00c-a9d8c391c3df", 
                                "lb/ft³", 
                                "no description available")),
                        new EnumListItem(
                            12,
                            (uint)Density_ENUM16_List.Density_PoundPerGallon, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerGallon", 
                                "4d680a09-e4cb-c7e7-e5e6-a0e6ba91a913", 
                                "lb/gal (us)", 
                                "no description available")),
                        new EnumListItem(
                            13,
                            (uint)Density_ENUM16_List.Density_PoundPerBarrelLiquid, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerBarrelLiquid", 
                                "49624a57-7040-2d4f-325f-fc5952fda1fc", 
                                "lb/bbl (us;liq.)", 
                                "no description available")),
                        new EnumListItem(
                            14,
                            (uint)Density_ENUM16_List.Density_PoundPerBarrelFederal, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerBarrelFederal", 
                                "34557a32-5b33-2a51-4f49-002948130d7d", 
                                "lb/bbl (us;beer)", 
                                "no description available")),
                        new EnumListItem(
                            15,
                            (uint)Density_ENUM16_List.Density_PoundPerBarrelOil, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerBarrelOil", 
                                "45627a5e-6a18-1b36-f00c-a9d8c390afee", 
                                "lb/bbl (us;oil)", 
                                "no description available")),
                        new EnumListItem(
                            16,
                            (uint)Density_ENUM16_List.Density_PoundPerBarrelTank, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerBarrelTank", 
                                "26517a70-5b37-123a-4071-b0e2d77ba21f", 
                                "lb/bbl (us;tank)", 
                                "no description available")),
                        new EnumListItem(
                            17,
                            (uint)Density_ENUM16_List.Density_PoundPerImpGallon, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerImpGallon", 
                                "265c4f77-7037-2138-f00c-a9d8c397bbf3", 
                                "lb/gal (imp)", 
                                "no description available")),
                        new EnumListItem(
                            18,
                            (uint)Density_ENUM16_List.Density_PoundPerimpBarrelFederal, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerimpBarrelFederal", 
                                "8ebed7de-c0a7-024c-563e-0f4852170660", 
                                "lb/bbl (imp;beer)", 
                                "no description available")),
                        new EnumListItem(
                            19,
                            (uint)Density_ENUM16_List.Density_PoundPerImpBarrelOil, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "PoundPerImpBarrelOil", 
                                "195e5789-6a0b-0355-605b-f733520dadfa", 
                                "lb/bbl (imp;oil)", 
                                "no description available"))
                    }
                );
            // Nothing caches the list, so changes to the entries take effect on the next call.
            return enumList;
        }
    }
}
