/*
 * Supplies the value sets for totalizer and up-/download parameters of one device model through
 * seven stateless provider classes. Each class pairs a nested uint enum with a GetList method that
 * builds the matching item list. Six implement IEDDEnumerationListProvider and return an
 * EnumItemsList; UDLFeature_BIT_ENUM16 implements IEDDBitEnumerationListProvider and returns a
 * BitEnumItemsList of single-bit flags. In every class the enum member values equal the ids given
 * to the list entries, and entries are numbered 0, 1, 2 and so on in enum declaration order, so
 * enum and list must change together. Each GetList call builds a fresh list whose LocalizedString
 * objects all name the DeviceModelResources set.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    
        /// <summary>
        /// Value set for a totalizer control command with five choices: plain totalizing, or a
        /// reset or preset combined with either holding or totalizing. The class holds no fields,
        /// so every instance yields an identical list.
        /// </summary>
        public  class TotalizerControlMode_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider
        {                                              

             /// <summary>
             /// Members mirror the ids in GetList one for one and in the same order, so a cast such
             /// as (TotalizerControlMode_ENUM16_List)198 gives
             /// TotalizerControlMode_ResetAndTotalize. The values are not sorted, so list position
             /// and numeric order differ.
             /// </summary>
             public  enum TotalizerControlMode_ENUM16_List : uint
             {
                 /// <summary>
                 /// Index 0, the first entry in the list, with the plain text 'Totalize'.
                 /// </summary>
                 TotalizerControlMode_Totalize = 33310,
                 /// <summary>
                 /// The entry for this id reads 'Reset + hold', so this member is the reset that
                 /// holds afterwards; reset followed by totalizing is the separate id 198.
                 /// </summary>
                 TotalizerControlMode_Reset = 33046,
                 /// <summary>
                 /// Its entry likewise reads 'Preset + hold'; preset followed by totalizing is id
                 /// 199.
                 /// </summary>
                 TotalizerControlMode_Preset = 33308,
                 /// <summary>
                 /// Ids follow no ascending pattern here, so converting between id and list index
                 /// needs a lookup rather than arithmetic: id 198 sits at index 3, after ids in the
                 /// 33000s.
                 /// </summary>
                 TotalizerControlMode_ResetAndTotalize = 198,
                 /// <summary>
                 /// Entry text 'Preset + totalize'; together with 198, these are the two members
                 /// whose entries carry a descriptive sentence.
                 /// </summary>
                 TotalizerControlMode_PresetAndTotalize = 199,
                
             }
                /// <summary>
                /// Builds the list from scratch on each call: one EnumListItem per enum member,
                /// holding its 0-based index, the member's numeric value as id, and a
                /// LocalizedString with a key and text for the choice. Only the two
                /// totalize-combined entries carry a real description; the other three pass '-'.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList GetList()
                {
                    // Index values run 0 to 4 without gaps in declaration order; inserting a
                    // choice means renumbering the later indices and adding the matching enum
                    // member with the same id.
                    return new global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    0, // Index
							    33310, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Totalize", "2e674a1a-0fdf-92dc-fb0c-bcd2dcbab611", "Totalize", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    1, // Index
							    33046, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ResetAndHold", "0d5c4f74-0ee3-9ad2-d30c-d0e3e187c309", "Reset + hold", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    2, // Index
							    33308, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "PresetAndHold", "3351298c-6c56-8be7-e0f6-cfe3e0abc9e5", "Preset + hold", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    3, // Index
							    198, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ResetAndTotalize", "a8cca762-7357-0029-3179-1642511c237a", "Reset + totalize", "Resets the totalizer and immediatly starts new totalization.")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    4, // Index
							    199, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "PresetAndTotalize", "8fd3aff6-b564-f05b-2889-0341410f2685", "Preset + totalize", "Sets the totalizer value to the preset valeu and immediatly starts new totalization.")
						    )
				        }
				    );
                }
        }
    
        /// <summary>
        /// Three-choice value set whose entries read 'Stop', 'Actual value' and 'Last valid value'.
        /// </summary>
        public  class TotalizerFailSafeMode_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider
        {                                              

             /// <summary>
             /// Member names differ from the entry wording: FailHold appears as 'Stop', Run as
             /// 'Actual value' and Memory as 'Last valid value'. Entries match members by numeric
             /// value, not by name.
             /// </summary>
             public  enum TotalizerFailSafeMode_ENUM16_List : uint
             {
                 TotalizerFailSafeMode_FailHold = 276,
                 TotalizerFailSafeMode_Run = 33061,
                 /// <summary>
                 /// Highest index, 2; a value read back as 32970 maps to this member by a direct
                 /// cast.
                 /// </summary>
                 TotalizerFailSafeMode_Memory = 32970,
                
             }
                /// <summary>
                /// Returns a new three-entry list on each call, with indices 0 to 2 in enum order
                /// and each id equal to the member value above. All three descriptions are '-'.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList GetList()
                {
                    // The index arguments 0, 1 and 2 match each entry's position in the array
                    // passed to the list constructor.
                    return new global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    0, // Index
							    276, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Stop", "c3f2eff0-fbe7-95ad-eb0b-a2cfbad2a220", "Stop", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    1, // Index
							    33061, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ActualValue", "3958effc-10ec-88a6-df13-b3d1d3b4941c", "Actual value", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    2, // Index
							    32970, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "LastValidValue", "305c544e-6158-0e3d-f5fd-8ad1dad28911", "Last valid value", "-")
						    )
				        }
				    );
                }
        }
    
        /// <summary>
        /// Value set that chooses what the totalizer sums, according to its entries: net flow,
        /// forward flow only or reverse flow only.
        /// </summary>
        public  class TotalizerMode_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider
        {                                              

             /// <summary>
             /// Balanced is shown as 'Net flow total', PositiveOnly as 'Forward flow total' and
             /// NegativeOnly as 'Reverse flow total'.
             /// </summary>
             public  enum TotalizerMode_ENUM16_List : uint
             {
                 TotalizerMode_Balanced = 33306,
                 TotalizerMode_PositiveOnly = 33028,
                 TotalizerMode_NegativeOnly = 32976,
                
             }
                /// <summary>
                /// Builds three entries, indices 0 to 2, with ids 33306, 33028 and 32976 in that
                /// order, so the list runs in descending id order. All descriptions are '-'.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList GetList()
                {
                    // A fresh list is allocated per call, so callers that compare lists by
                    // reference get a different object every time.
                    return new global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    0, // Index
							    33306, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NetFlowTotal", "c2f2f40a-e8e3-a4b9-e307-c1a5d1d9a81b", "Net flow total", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    1, // Index
							    33028, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ForwardFlowTotal", "35736d4e-785f-0b3f-bd07-bcd6d1deb3fa", "Forward flow total", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    2, // Index
							    32976, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ReverseFlowTotal", "35736d4e-785f-0b3f-c9fc-c0c2d8d3acfa", "Reverse flow total", "-")
						    )
				        }
				    );
                }
        }
    
        /// <summary>
        /// The largest value set in this namespace: 37 totalizer units spanning mass, volume,
        /// user-defined, and normal or standard volumes, with one list entry per enum member.
        /// </summary>
        public  class TotalizerUnits_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider
        {                                              

             /// <summary>
             /// Members are grouped by kind rather than sorted by id: mass units first, then volume
             /// units, then normal and standard volumes, ending with the user-corrected volume. Ids
             /// between 1034 and 1648 and ids between 32774 and 32989 are mixed within the groups.
             /// </summary>
             public  enum TotalizerUnits_ENUM16_List : uint
             {
                 /// <summary>
                 /// Gram is index 0 with id 1089, yet kiloGram right after it has the lower id
                 /// 1088, so entry order comes from declaration, not from id size.
                 /// </summary>
                 TotalizerUnits_Gram = 1089,
                 TotalizerUnits_kiloGram = 1088,
                 TotalizerUnits_Ton = 1092,
                 TotalizerUnits_Ounce = 1093,
                 TotalizerUnits_Pound = 1094,
                 TotalizerUnits_ShortTon = 1095,
                 /// <summary>
                 /// User-defined mass unit with the entry text 'User mass'; this list fixes no
                 /// actual unit for it.
                 /// </summary>
                 TotalizerUnits_UserMass = 32774,
                 TotalizerUnits_cubiccentiMeter = 1571,
                 TotalizerUnits_cubicdeciMeter = 1035,
                 TotalizerUnits_cubicMeter = 1034,
                 TotalizerUnits_milliLiter = 1040,
                 TotalizerUnits_Liter = 1038,
                 TotalizerUnits_hectoLiter = 1041,
                 /// <summary>
                 /// Entry text 'Ml Mega' with the description 'Mega Liter Unit', one of only three
                 /// unit entries with a description of their own.
                 /// </summary>
                 TotalizerUnits_megaLiter = 32805,
                 TotalizerUnits_acreFoot = 1572,
                 TotalizerUnits_cubicFoot = 1043,
                 TotalizerUnits_fluidOunce = 1570,
                 TotalizerUnits_Gallon = 1048,
                 TotalizerUnits_kiloGallon = 1648,
                 TotalizerUnits_megaGallon = 32806,
                 TotalizerUnits_BarrelLiquid = 1052,
                 /// <summary>
                 /// Entry text 'bbl (us;beer)'; its description gives it as 31 gal.
                 /// </summary>
                 TotalizerUnits_BarrelFederal = 1641,
                 TotalizerUnits_BarrelOil = 1051,
                 TotalizerUnits_BarrelTank = 32808,
                 TotalizerUnits_ImperialGallon = 1049,
                 TotalizerUnits_megaImperialGallon = 32807,
                 TotalizerUnits_ImperialBarrelFederal = 32810,
                 TotalizerUnits_ImperialBarrelOil = 32809,
                 /// <summary>
                 /// User-defined volume, shown as 'User vol.'.
                 /// </summary>
                 TotalizerUnits_UserVolume = 32803,
                 /// <summary>
                 /// The normal and standard volume entries use ids 1573 to 1575 for Nm³, Nl and
                 /// Sm³, but 1053 for the standard cubic foot.
                 /// </summary>
                 TotalizerUnits_NormalLiter = 1574,
                 TotalizerUnits_NormalcubicMeter = 1573,
                 TotalizerUnits_StandardcubicMeter = 1575,
                 TotalizerUnits_StandardcubicFoot = 1053,
                 /// <summary>
                 /// SusGallon, SusBarrel and SimpGallon appear as 'Sgal (us)', 'Sbbl (us;liq.)' and
                 /// 'Sgal (imp)', carrying the same S prefix as 'Sm³' and 'Sft³'.
                 /// </summary>
                 TotalizerUnits_SusGallon = 32852,
                 TotalizerUnits_SusBarrel = 32857,
                 TotalizerUnits_SimpGallon = 32862,
                 /// <summary>
                 /// Last member, index 36; the entries run 0 to 36, one per member, so the enum has
                 /// 37 members.
                 /// </summary>
                 TotalizerUnits_UserCorrVolume = 32989,
                
             }
                /// <summary>
                /// Creates all 37 entries on each call. List position is the index, while the id is
                /// the unit's numeric value: id 1034 (cubicMeter) sits at index 9, after id 1035
                /// (cubicdeciMeter) at index 8. Only megaLiter, BarrelFederal and
                /// ImperialBarrelFederal carry a description of their own; the rest pass 'no
                /// description available'.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList GetList()
                {
                    // Keeping indices gap-free matters here more than anywhere, since an insertion
                    // in the middle shifts up to 36 later indices.
                    return new global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    0, // Index
							    1089, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Gram", "bed4030c-087e-3872-7ca6-5e6e486b47ad", "g", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    1, // Index
							    1088, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "kiloGram", "a600f118-f9e9-a1de-ebed-d0cfd96252af", "kg", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    2, // Index
							    1092, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ton", "b3fcfeaa-9a7e-3872-7ca6-5e6e5568549f", "t", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    3, // Index
							    1093, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ounce", "c4ecdf20-09e1-9d72-7ca6-5e6e506e54a3", "oz", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    4, // Index
							    1094, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Pound", "c3ece01a-10ec-9c72-7ca6-5e6e51685bae", "lb", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    5, // Index
							    1095, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ShortTon", "d3e10019-f9d1-a0e1-ee1b-b2ddc26155b2", "STon", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    6, // Index
							    32774, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UserMass", "acee041e-f9d3-abd7-eef3-bfe1c96c4bb2", "User mass", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    7, // Index
							    1571, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "cubiccentiMeter", "26545b87-8351-d23d-6571-43cdc7e3aa13", "cm³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    8, // Index
							    1035, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "cubicdeciMeter", "27575977-5131-124c-5419-bdd1d9d0b10d", "dm³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    9, // Index
							    1034, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "cubicMeter", "35daf51f-00f0-97d5-f109-c7d1b1d3bc0f", "m³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    10, // Index
							    1040, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "milliLiter", "3bd9f91f-00f0-97df-e513-cad7bacbc612", "ml", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    11, // Index
							    1038, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Liter", "d1ecdc14-0fe3-aa72-7ca6-5e6e4d625aa5", "l", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    12, // Index
							    1041, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "hectoLiter", "41d9f91f-00f0-97da-e10a-d2ddb5c7bd1a", "hl", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    13, // Index
							    32805, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "megaLiter", "abf60510-0ddd-a5d7-e308-aad7e2c3bfa1", "Ml Mega", "Mega Liter Unit")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    14, // Index
							    1572, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "acreFoot", "a5fc001f-f9df-9be4-e1ec-cdddd65c58a5", "af", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    15, // Index
							    1043, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "cubicFoot", "c2d3001a-0fdd-9be7-de10-c1b4d3ddbca9", "ft³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    16, // Index
							    1570, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "fluidOunce", "29dc0619-fde3-97d8-e81c-c7d2b6dac90d", "fl oz (us)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    17, // Index
							    1048, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Gallon", "cefbeff1-fbea-a4e1-eaa6-5e6e485a52ac", "gal (us)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    18, // Index
							    1648, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "kiloGallon", "15eefc17-0aec-97dd-e513-cdb5cdcebe1f", "kgal (us)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    19, // Index
							    32806, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "megaGallon", "15eefc17-0aec-97df-e10e-bfb5cfcab911", "Mgal (us)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    20, // Index
							    1052, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "BarrelLiquid", "2e6b527d-70f3-a1d6-dbe8-bfe0b5bfc4fe", "bbl (us;liq.)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    21, // Index
							    1641, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "BarrelFederal", "0b5f3b75-7145-17d3-e806-a0cfb5ccbd1f", "bbl (us;beer)", "barrel (U.S. federal or beer) = 31 gal, ")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    22, // Index
							    1051, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "BarrelOil", "c4f9df14-07dd-7ad3-ee19-c3da92c3c4b2", "bbl (us;oil)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    23, // Index
							    32808, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "BarrelTank", "30f9e40c-09e9-97b4-dd19-d0d3afaeb921", "bbl (us;tank)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    24, // Index
							    1049, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ImperialGallon", "3b585e5e-434c-114e-5a15-bdb7b7d6bb18", "gal (imp)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    25, // Index
							    32807, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "megaImperialGallon", "7c626259-7a58-fe51-2d69-37223f39197e", "Mgal (imp)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    26, // Index
							    32810, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ImperialBarrelFederal", "84bb9fe9-bfa6-894e-437f-e635213e2e73", "bbl (imp;beer)", "barrel (Imperial federal or beer) ")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    27, // Index
							    32809, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ImperialBarrelOil", "425c6480-3e4c-ec46-5485-1344062f0c13", "bbl (imp;oil)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    28, // Index
							    32803, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UserVolume", "1bfcfc20-08e3-97c7-ef0c-d0c4c5d8c020", "User vol.", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    29, // Index
							    1574, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NormalLiter", "355f4f14-0fe3-aad1-ca16-d0dbb0d4a417", "Nl", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    30, // Index
							    1573, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NormalcubicMeter", "2e5b6083-724a-0523-2f80-384621b6c720", "Nm³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    31, // Index
							    1575, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "StandardcubicMeter", "aa507173-5f66-fe3f-5556-2d4607451b67", "Sm³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    32, // Index
							    1053, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "StandardcubicFoot", "255d6770-7058-fd51-4256-3124383c0f23", "Sft³", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    33, // Index
							    32852, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "SusGallon", "c0f9fc1a-09dd-8be7-efed-bfdac0ddc787", "Sgal (us)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    34, // Index
							    32857, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "SusBarrel", "c0000310-07dd-8be7-efe8-bfe0c6d3c582", "Sbbl (us;liq.)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    35, // Index
							    32862, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "SimpGallon", "15eefc17-0aec-97c5-e514-ceb5b5cebf20", "Sgal (imp)", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    36, // Index
							    32989, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UserCorrVolume", "126f7573-605a-1a55-4f0c-bdc3c9d1bdf5", "UserCrVol.", "no description available")
						    )
				        }
				    );
                }
        }
    
        /// <summary>
        /// Flag set of up-/download features, provided as a bit enumeration rather than a single
        /// choice, so a value may combine several entries.
        /// </summary>
        public  class UDLFeature_BIT_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDBitEnumerationListProvider
        {                                              

             /// <summary>
             /// Each value is a distinct power of two (1, 2 and 4), so a combined value splits in
             /// only one way. For example, 5 = 4 + 1 sets MBUFSupport and ULSupport with DLSupport
             /// clear, and 7 sets all three.
             /// </summary>
             public  enum UDLFeature_BIT_ENUM16_List : uint
             {
                 /// <summary>
                 /// Lowest bit, value 1; its entry reads 'Upload support'.
                 /// </summary>
                 UDLFeature_ULSupport = 1,
                 UDLFeature_DLSupport = 2,
                 /// <summary>
                 /// A further flag needs the next unused bit, 8; a value such as 3 or 6 would
                 /// overlap the flags already defined.
                 /// </summary>
                 UDLFeature_MBUFSupport = 4,
                
             }
                /// <summary>
                /// Returns a BitEnumItemsList of BitEnumListItem entries. The index counts
                /// positions 0 to 2 while the id is the bit value, so index 2 carries id 4. Texts
                /// are 'Upload support', 'Download support' and 'Multibuffer support'.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.BitEnumItemsList GetList()
                {
                    // A bit list is built here instead of an EnumItemsList, matching the
                    // IEDDBitEnumerationListProvider interface this class implements.
                    return new global::CoDIA.Extension.EDDDataTypes.List.BitEnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IBitEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.BitEnumListItem
						    (   
							    0, // Index
							    1, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UploadSupport", "b8e5dd15-17ed-a9c7-bbf3-aef4e0dc9e8a", "Upload support", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.BitEnumListItem
						    (   
							    1, // Index
							    2, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadSupport", "2de5cc14-22ec-b4d2-b8e2-91f9e1da99fc", "Download support", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.BitEnumListItem
						    (   
							    2, // Index
							    4, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "MultibufferSupport", "29696d73-6a68-b4d7-c9d6-b5bbbad49ddb", "Multibuffer support", "-")
						    )
				        }
				    );
                }
        }
    
        /// <summary>
        /// Command value set for up-/download operations: starting an upload, starting a download
        /// in one of two ways, aborting, terminating, and confirming a download's status.
        /// </summary>
        public  class UDLOperationCode_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider
        {                                              

             /// <summary>
             /// DLInitiateSmooth is worded 'Download to different device' and DLInitiateStrict
             /// 'Download to identical device'; only the entry texts say which target each one
             /// means.
             /// </summary>
             public  enum UDLOperationCode_ENUM16_List : uint
             {
                 /// <summary>
                 /// Index 0, entry 'Initiate upload', the only upload-specific command in this set.
                 /// </summary>
                 UDLOperationCode_ULInitiate = 33116,
                 UDLOperationCode_DLInitiateSmooth = 32868,
                 UDLOperationCode_DLInitiateStrict = 33426,
                 /// <summary>
                 /// Abort and terminate are separate commands with adjacent ids, 33113 and 33114,
                 /// and texts 'Abort up-/download' and 'Terminate up-/download'.
                 /// </summary>
                 UDLOperationCode_UDLAbort = 33113,
                 UDLOperationCode_UDLTerminate = 33114,
                 /// <summary>
                 /// The only entry here whose description is 'no description available'; the other
                 /// five pass '-'.
                 /// </summary>
                 UDLOperationCode_DLConfirm = 33462,
                
             }
                /// <summary>
                /// Builds six entries, indices 0 to 5 in enum order, each id equal to the member
                /// value.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList GetList()
                {
                    // The ids are not ascending (33116, 32868, 33426, and so on), so an id's index
                    // has to be looked up, not computed.
                    return new global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    0, // Index
							    33116, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "InitiateUpload", "fb556683-6f43-25d8-e0be-c8dcdac271d8", "Initiate upload", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    1, // Index
							    32868, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadToDifferentDevice", "74eba8e8-e5ac-8892-4427-33494127d00e", "Download to different device", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    2, // Index
							    33426, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadToIdenticalDevice", "67e3a8e8-e5ac-8892-4433-31423842c70c", "Download to identical device", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    3, // Index
							    33113, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "AbortUpDownload", "11415b81-6a59-abb4-e3e4-cce7bbc954cb", "Abort up-/download", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    4, // Index
							    33114, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "TerminateUpDownload", "0847667a-595a-fe44-6d49-26372d307dc5", "Terminate up-/download", "-")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    5, // Index
							    33462, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ConfirmDownloadStatus", "00786975-6f54-1e26-3946-3d4f43cb6ca8", "Confirm download status", "no description available")
						    )
				        }
				    );
                }
        }
    
        /// <summary>
        /// Status value set for an up-/download: inactive, download temporarily impossible, upload
        /// or download active, verification active, and three download outcomes.
        /// </summary>
        public  class UDLStatus_ENUM16 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider
        {                                              

             /// <summary>
             /// Eight members. The outcomes DLSuccess, DLWarning and DLFailed have ids 32865, 32867
             /// and 32864, which are not in outcome order, so the ids carry no ranking.
             /// </summary>
             public  enum UDLStatus_ENUM16_List : uint
             {
                 /// <summary>
                 /// Index 0, entry 'Up-/download inactive', the first of the eight states.
                 /// </summary>
                 UDLStatus_UDLInactive = 33111,
                 UDLStatus_DLTemporarayImpossible = 32866,
                 UDLStatus_ULActive = 33115,
                 UDLStatus_DLActive = 32863,
                 /// <summary>
                 /// Its entry text, 'Up-/Download verification active', covers both directions,
                 /// although the member name starts with DL.
                 /// </summary>
                 UDLStatus_DLVerificationActive = 33112,
                 UDLStatus_DLSuccess = 32865,
                 UDLStatus_DLWarning = 32867,
                 /// <summary>
                 /// Last member, index 7, with the text 'Download failed'.
                 /// </summary>
                 UDLStatus_DLFailed = 32864,
                
             }
                /// <summary>
                /// Builds eight entries, indices 0 to 7 in enum order; all eight descriptions are
                /// 'no description available'.
                /// </summary>
                public global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList GetList()
                {
                    // Ids 32863 to 32867 form a run of five consecutive values, spread over
                    // indices 3, 7, 5, 1 and 6 in that id order.
                    return new global::CoDIA.Extension.EDDDataTypes.List.EnumItemsList
		            (
      				    new global::CoDIA.Extension.EDDDataTypes.ListItem.IEnumListItem[]
					    {
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    0, // Index
							    33111, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UpDownloadInactive", "2b6f5170-80c3-b1d0-c5ea-a3dec6a69de2", "Up-/download inactive", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    1, // Index
							    32866, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadTemporaryImpossible", "a8d5ddd0-ecbd-688d-a560-225b383bea32", "Download temporary impossible", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    2, // Index
							    33115, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UploadActive", "a606f414-0ce3-83bc-d3dc-c4e86a702077", "Upload active", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    3, // Index
							    32863, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadActive", "95050013-17ee-a3ac-a0d6-c2ece0d52077", "Download active", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    4, // Index
							    33112, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "UpDownloadVerificationActive", "99e69fe6-ee8e-7287-3b68-1c4a2332dc54", "Up-/Download verification active", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    5, // Index
							    32865, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadSucceeded", "163ef71c-19eb-b1a9-c3d8-d5d5c7c493ef", "Download succeeded", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    6, // Index
							    32867, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadTerminatedWithWarnings", "253f5c73-8260-1a01-2550-205d4b340be0", "Download terminated with warnings", "no description available")
						    ),
						    
						    new global::CoDIA.Extension.EDDDataTypes.ListItem.EnumListItem
						    (   
							    7, // Index
							    32864, // EDD identifier (id)
							    new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "DownloadFailed", "95050013-17ee-a3ac-a5d9-b5e4d2c31f77", "Download failed", "no description available")
						    )
				        }
				    );
                }
        }
    
}
