/*
 * Twelve classes each pair a nested enum of numeric codes for one setting or status with a GetList
 * method that returns those codes as an EnumItemsList of localized choices through
 * IEDDEnumerationListProvider. In every GetList the first EnumListItem argument is a position
 * index counting 0, 1, 2 in array order. The second argument repeats the matching enum member's
 * value in declaration order, so an enum and its list must be edited together. Each
 * LocalizedString names the "DeviceModelResources" set and a key, with the label text as fourth
 * argument and a description or "-" as fifth. Nothing is cached, so each GetList call builds a new
 * list.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using CoDIA.Extension.EDDDataTypes.List;
    using CoDIA.Extension.EDDDataTypes.ListItem;
    using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using CoDIA.Infrastructure.Localization;
    
    
    /// <summary>
    /// Three-way operating mode choice. Its codes are not ascending in list order (32935, 33307,
    /// 33091), so the index can't be computed from the code or the reverse; a lookup must go
    /// through the items.
    /// </summary>
    public class PFSOperatingMode_ENUM16 : IEDDEnumerationListProvider
    {
        
        /// <summary>
        /// Casting a member to uint gives the same number passed as the second EnumListItem
        /// argument; for example PFSOperatingMode_Frequency gives 33307, which sits at index 1 in
        /// GetList.
        /// </summary>
        public enum PFSOperatingMode_ENUM16_List : uint
        {
            
            PFSOperatingMode_Pulse = 32935,
            
            PFSOperatingMode_Frequency = 33307,
            
            /// <summary>
            /// This member appears to the user under the key and text "Switch", not "State", so
            /// search by code 33091 rather than by name when tracing it to its label.
            /// </summary>
            PFSOperatingMode_State = 33091,
        }
        
        /// <summary>
        /// Builds the items in the order Pulse, Frequency, Switch, so a consumer that lists by
        /// index 0 to 2 shows that order whatever the code values are.
        /// </summary>
        public EnumItemsList GetList()
        {
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 32935, new LocalizedString("DeviceModelResources", "Pulse", "b905f102-e6f5-b8e5-df7f-5a7366540d94", "Pulse", "-", new object[0])),
                            new EnumListItem(((ushort)(1)), 33307, new LocalizedString("DeviceModelResources", "Frequency", "2c030208-05e3-c5d1-c0f1-bfe4dbb971f4", "Frequency", "-", new object[0])),
                            new EnumListItem(((ushort)(2)), 33091, new LocalizedString("DeviceModelResources", "Switch", "ae06f102-e9f7-b5e6-dde7-5a7366541093", "Switch", "-", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Two-value output state. Open is index 0 with code 32988 and Closed is index 1 with the
    /// smaller code 32834, so sorting by code would reverse the shown order.
    /// </summary>
    public class PFSStateOutput_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum PFSStateOutput_ENUM16_List : uint
        {
            
            PFSStateOutput_SwitchOpen = 32988,
            
            PFSStateOutput_SwitchClosed = 32834,
        }
        
        public EnumItemsList GetList()
        {
            // Both labels are the bare words "Open" and "Closed", with "-" as the description; the
            // enum's SwitchOpen and SwitchClosed names do not appear in the shown text.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 32988, new LocalizedString("DeviceModelResources", "Open", "b4fdd715-00c9-b7c7-f30d-cd6e546c2693", "Open", "-", new object[0])),
                            new EnumListItem(((ushort)(1)), 32834, new LocalizedString("DeviceModelResources", "Closed", "b4fdcb11-0ace-bddc-e2ea-cbddc7d18a93", "Closed", "-", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Its codes 575 and 576 are consecutive and far below the 32xxx range most other lists here
    /// use, so code ranges do not identify which enum a value belongs to.
    /// </summary>
    public class PowerLineCurrentSync_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum PowerLineCurrentSync_ENUM16_List : uint
        {
            
            PowerLineCurrentSync_Synchronous = 575,
            
            PowerLineCurrentSync_Asynchronous = 576,
        }
        
        public EnumItemsList GetList()
        {
            // Both keys carry the "UniversalFiller_" prefix and the description "no description
            // available", unlike the plain keys of the other lists; a rename must keep the key
            // spelled as the resource set has it.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 575, new LocalizedString("DeviceModelResources", "UniversalFiller_Synchronous", "9ecc94f7-f4a4-6aa7-d17f-2c585b070899", "Synchronous", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 576, new LocalizedString("DeviceModelResources", "UniversalFiller_Asynchronous", "a8d599d5-f7c5-5abc-adf2-9e59502e1e48", "Asynchronous", "no description available", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Off uses code 33004, the same code as the Off members of PulseInputSelector_ENUM16 and
    /// PulseSimulationMode_ENUM16, so a raw code alone does not say which setting it came from.
    /// </summary>
    public class PowerLineSyncMode_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum PowerLineSyncMode_ENUM16_List : uint
        {
            
            PowerLineSyncMode_Off = 33004,
            
            PowerLineSyncMode_Auto = 32809,
        }
        
        public EnumItemsList GetList()
        {
            // Off and Auto are given differing descriptions, "no description available" and "-",
            // so descriptions here are not uniform across items of one list.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 33004, new LocalizedString("DeviceModelResources", "Off", "c9f9d2e8-0ad7-367d-8195-387e655a4592", "Off", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 32809, new LocalizedString("DeviceModelResources", "Auto", "d808e2f8-e4e6-aaec-8195-387e655a4584", "Auto", "-", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Power-on choice of Min, Max or a custom value; codes 32972, 32962 and 33287 fall in list
    /// order as index 0, 1 and 2.
    /// </summary>
    public class PowerOnMode_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum PowerOnMode_ENUM16_List : uint
        {
            
            PowerOnMode_Min = 32972,
            
            PowerOnMode_Max = 32962,
            
            /// <summary>
            /// Custom is shown as "Defined value" under the key "DefinedValue", while the Min and
            /// Max labels are "Min." and "Max." with a trailing period.
            /// </summary>
            PowerOnMode_Custom = 33287,
        }
        
        public EnumItemsList GetList()
        {
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 32972, new LocalizedString("DeviceModelResources", "Min", "6393769e-827b-4769-727f-547d60424fb1", "Min.", "-", new object[0])),
                            new EnumListItem(((ushort)(1)), 32962, new LocalizedString("DeviceModelResources", "Max", "6393769e-827b-4769-727f-4c87604247bb", "Max.", "-", new object[0])),
                            new EnumListItem(((ushort)(2)), 33287, new LocalizedString("DeviceModelResources", "DefinedValue", "a7f8dc08-f0e0-abbf-d3e1-d5e7756453a2", "Defined value", "no description available", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Eighteen accuracy steps with consecutive codes 32 to 49, so here index equals code minus 32;
    /// for example ACC_1ms is code 41 and sits at index 41 − 32 = 9.
    /// </summary>
    public class PreciseTimeClockAccuracy_ENUM8 : IEDDEnumerationListProvider
    {
        
        public enum PreciseTimeClockAccuracy_ENUM8_List : uint
        {
            
            PreciseTimeClockAccuracy_ACC_25ns = 32,
            
            PreciseTimeClockAccuracy_ACC_100ns = 33,
            
            PreciseTimeClockAccuracy_ACC_250ns = 34,
            
            PreciseTimeClockAccuracy_ACC_1us = 35,
            
            PreciseTimeClockAccuracy_ACC_2_5us = 36,
            
            PreciseTimeClockAccuracy_ACC_10us = 37,
            
            PreciseTimeClockAccuracy_ACC_25us = 38,
            
            PreciseTimeClockAccuracy_ACC_100us = 39,
            
            PreciseTimeClockAccuracy_ACC_250us = 40,
            
            PreciseTimeClockAccuracy_ACC_1ms = 41,
            
            PreciseTimeClockAccuracy_ACC_2_5ms = 42,
            
            PreciseTimeClockAccuracy_ACC_10ms = 43,
            
            PreciseTimeClockAccuracy_ACC_25ms = 44,
            
            PreciseTimeClockAccuracy_ACC_100ms = 45,
            
            PreciseTimeClockAccuracy_ACC_250ms = 46,
            
            PreciseTimeClockAccuracy_ACC_1s = 47,
            
            PreciseTimeClockAccuracy_ACC_10s = 48,
            
            /// <summary>
            /// The open-ended last step, code 49 at index 17, shown as "Greater than 10s" under the
            /// key "GreaterThant10s", which must stay spelled that way to match its resource entry.
            /// </summary>
            PreciseTimeClockAccuracy_ACC_gt10s = 49,
        }
        
        public EnumItemsList GetList()
        {
            // The index-equals-code-minus-32 relation holds only while items stay in enum order
            // with no gaps; inserting a step in the middle would shift every later index and code
            // by one.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 32, new LocalizedString("DeviceModelResources", "25ns", "0c6b6ff8-03d4-91ac-99fd-8ca7daa9abc6", "25 ns", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 33, new LocalizedString("DeviceModelResources", "100ns", "082d2c67-76d4-91ac-99fd-8ba29ca4bff3", "100 ns", "no description available", new object[0])),
                            new EnumListItem(((ushort)(2)), 34, new LocalizedString("DeviceModelResources", "250ns", "09322c67-76d4-91ac-99fd-8ca79ca4bff3", "250 ns", "no description available", new object[0])),
                            new EnumListItem(((ushort)(3)), 35, new LocalizedString("DeviceModelResources", "1us", "4afcfbf8-03d4-91ac-99fd-8be7df957d0a", "1 us", "no description available", new object[0])),
                            new EnumListItem(((ushort)(4)), 36, new LocalizedString("DeviceModelResources", "2_5_us", "095c3158-7848-91ac-99fd-8cd1a1abbff3", "2.5 us", "no description available", new object[0])),
                            new EnumListItem(((ushort)(5)), 37, new LocalizedString("DeviceModelResources", "10us", "07726ff8-03d4-91ac-99fd-8ba2e1a9abc5", "10 us", "no description available", new object[0])),
                            new EnumListItem(((ushort)(6)), 38, new LocalizedString("DeviceModelResources", "25us", "0c726ff8-03d4-91ac-99fd-8ca7e1a9abc6", "25 us", "no description available", new object[0])),
                            new EnumListItem(((ushort)(7)), 39, new LocalizedString("DeviceModelResources", "100us", "082d2c6e-76d4-91ac-99fd-8ba29cabbff3", "100 us", "no description available", new object[0])),
                            new EnumListItem(((ushort)(8)), 40, new LocalizedString("DeviceModelResources", "250us", "09322c6e-76d4-91ac-99fd-8ca79cabbff3", "250 us", "no description available", new object[0])),
                            new EnumListItem(((ushort)(9)), 41, new LocalizedString("DeviceModelResources", "1ms", "4afcfbf8-03d4-91ac-99fd-8bdfdf957d02", "1 ms", "no description available", new object[0])),
                            new EnumListItem(((ushort)(10)), 42, new LocalizedString("DeviceModelResources", "2_5ms", "095c3166-76d4-91ac-99fd-8cd1a1a3bff3", "2.5 ms", "no description available", new object[0])),
                            new EnumListItem(((ushort)(11)), 43, new LocalizedString("DeviceModelResources", "10ms", "076a6ff8-03d4-91ac-99fd-8ba2d9a9abc5", "10 ms", "no description available", new object[0])),
                            new EnumListItem(((ushort)(12)), 44, new LocalizedString("DeviceModelResources", "25ms", "0c6a6ff8-03d4-91ac-99fd-8ca7d9a9abc6", "25 ms", "no description available", new object[0])),
                            new EnumListItem(((ushort)(13)), 45, new LocalizedString("DeviceModelResources", "100ms", "082d2c66-76d4-91ac-99fd-8ba29ca3bff3", "100 ms", "no description available", new object[0])),
                            new EnumListItem(((ushort)(14)), 46, new LocalizedString("DeviceModelResources", "250ms", "09322c66-76d4-91ac-99fd-8ca79ca3bff3", "250 ms", "no description available", new object[0])),
                            new EnumListItem(((ushort)(15)), 47, new LocalizedString("DeviceModelResources", "1s", "d6fcfbf8-03d4-91ac-99fd-8be5cb67bf94", "1s", "no description available", new object[0])),
                            new EnumListItem(((ushort)(16)), 48, new LocalizedString("DeviceModelResources", "10s", "4afcfbf8-03d4-91ac-99fd-8ba2df957dc4", "10s", "no description available", new object[0])),
                            new EnumListItem(((ushort)(17)), 49, new LocalizedString("DeviceModelResources", "GreaterThant10s", "1e6f615a-773a-0401-025f-305bce9633f3", "Greater than 10s", "no description available", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Port states with codes 1, 2, 3, 4, 8 and 9. No member has code 5, 6 or 7, so such a value
    /// matches no item, and indices do not follow codes: Uncalibrated is code 8 at index 4.
    /// </summary>
    public class PreciseTimePortState_ENUM8 : IEDDEnumerationListProvider
    {
        
        public enum PreciseTimePortState_ENUM8_List : uint
        {
            
            PreciseTimePortState_PTP_PST_INITIALIZING = 1,
            
            PreciseTimePortState_PTP_PST_FAULTY = 2,
            
            PreciseTimePortState_PTP_PST_DISABLED = 3,
            
            PreciseTimePortState_PTP_PST_LISTENING = 4,
            
            PreciseTimePortState_PTP_PST_UNCALIBRATED = 8,
            
            PreciseTimePortState_PTP_PST_SLAVE = 9,
        }
        
        public EnumItemsList GetList()
        {
            // Six items at indices 0 to 5; each label is the plain state word with "no description
            // available" as its description.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 1, new LocalizedString("DeviceModelResources", "Initializing", "7ca1ac33-281c-0006-266a-1b3bfe2afc61", "Initializing", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 2, new LocalizedString("DeviceModelResources", "Faulty", "26304c5f-4649-1abc-b701-a3c4a9b59efe", "Faulty", "no description available", new object[0])),
                            new EnumListItem(((ushort)(2)), 3, new LocalizedString("DeviceModelResources", "Disabled", "0c2e4a2e-4348-021f-2466-06cca7aa8cf1", "Disabled", "no description available", new object[0])),
                            new EnumListItem(((ushort)(3)), 4, new LocalizedString("DeviceModelResources", "Listening", "10383249-263e-1431-1d6f-133b0fbd8ff3", "Listening", "no description available", new object[0])),
                            new EnumListItem(((ushort)(4)), 8, new LocalizedString("DeviceModelResources", "Uncalibrated", "7da1903e-1f19-0012-2664-143e010d0950", "Uncalibrated", "no description available", new object[0])),
                            new EnumListItem(((ushort)(5)), 9, new LocalizedString("DeviceModelResources", "Slave", "1a564c60-3fd4-a0bc-b701-b0cf95bf8f05", "Slave", "no description available", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Two-value sync status: Bad is code 1 at index 0 and Good is code 2 at index 1, so here index
    /// is code minus 1.
    /// </summary>
    public class PreciseTimeSyncState_ENUM8 : IEDDEnumerationListProvider
    {
        
        public enum PreciseTimeSyncState_ENUM8_List : uint
        {
            
            PreciseTimeSyncState_PreciseTimeSyncStateBad = 1,
            
            /// <summary>
            /// Code 2 is shown as "Good"; the member keeps its name spelled as written, so
            /// references must use it exactly.
            /// </summary>
            PreciseTimeSyncState_PreciseTimePSyncStateGood = 2,
        }
        
        public EnumItemsList GetList()
        {
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 1, new LocalizedString("DeviceModelResources", "Bad", "2a3d5f69-633e-fb3e-305f-05411ebcc314", "Bad", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 2, new LocalizedString("DeviceModelResources", "Good", "354d3e7c-504d-1f24-3b6f-273f01290d83", "Good", "no description available", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Selects which flow quantity drives the pulse input, or Off. Off shares code 33004 with other
    /// lists, and the codes for indices 1 to 3 (33122, 32961, 33093) are not in order.
    /// </summary>
    public class PulseInputSelector_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum PulseInputSelector_ENUM16_List : uint
        {
            
            PulseInputSelector_Off = 33004,
            
            PulseInputSelector_VolumeFlow = 33122,
            
            PulseInputSelector_MassFlow = 32961,
            
            /// <summary>
            /// StdVolumeFlow is labeled "Corrected volume flow" under the key
            /// "CorrectedVolumeFlow", so the enum name and shown text differ.
            /// </summary>
            PulseInputSelector_StdVolumeFlow = 33093,
        }
        
        public EnumItemsList GetList()
        {
            // This Off item has its own LocalizedString arguments distinct from
            // PowerLineSyncMode_ENUM16's Off, even though both carry code 33004, so changing one
            // label leaves the other unchanged.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 33004, new LocalizedString("DeviceModelResources", "Off", "c0ecd6fd-f4e7-bd57-789e-507275645e97", "Off", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "2d3c4983-8ae6-9dc3-e716-afc8e4d0d305", "Volume flow", "no description available", new object[0])),
                            new EnumListItem(((ushort)(2)), 32961, new LocalizedString("DeviceModelResources", "MassFlow", "36e7e312-ebed-c6ce-d7eb-b1e5e8aaca07", "Mass flow", "no description available", new object[0])),
                            new EnumListItem(((ushort)(3)), 33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "ae6d3a58-8953-311b-4d51-324f520a0e76", "Corrected volume flow", "no description available", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Pulse simulation is Off, Continously or CountDown, at indices 0 to 2 with codes 33004, 32836
    /// and 32839.
    /// </summary>
    public class PulseSimulationMode_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum PulseSimulationMode_ENUM16_List : uint
        {
            
            PulseSimulationMode_Off = 33004,
            
            PulseSimulationMode_Continously = 32836,
            
            PulseSimulationMode_CountDown = 32839,
        }
        
        public EnumItemsList GetList()
        {
            // Continously is shown as "Fixed value" and CountDown as "Down-counting value", so the
            // shown labels describe the value used rather than repeating the enum names.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 33004, new LocalizedString("DeviceModelResources", "Off", "d0d5e000-02d0-b5cb-879b-5a7d4e64509d", "Off", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 32836, new LocalizedString("DeviceModelResources", "FixedVal", "362e4069-83ea-bdd4-fc0f-c6f6adaab916", "Fixed value", "-", new object[0])),
                            new EnumListItem(((ushort)(2)), 32839, new LocalizedString("DeviceModelResources", "DownCountingValue", "403f5883-7a64-fa2b-6076-2f27bddbbee0", "Down-counting value", "-", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Two-item action list: Cancel is code 32823 at index 0 and ResetAndTotalize is code 198 at
    /// index 1, so the smaller code comes second.
    /// </summary>
    public class Reset_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum Reset_ENUM16_List : uint
        {
            
            Reset_Cancel = 32823,
            
            Reset_ResetAndTotalize = 198,
        }
        
        public EnumItemsList GetList()
        {
            // The ResetAndTotalize item is the only one in these lists whose fifth argument is
            // real description text rather than "-" or "no description available".
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 32823, new LocalizedString("DeviceModelResources", "Cancel", "63958673-967a-4669-7f91-2e706f5a41ab", "Cancel", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 198, new LocalizedString("DeviceModelResources", "ResetAndTotalize", "39796647-ece4-bbdd-c8e1-bdc7c4dab10d", "Reset + totalize", "Resets the totalizer and immediatly starts new totalization.", new object[0]))})));
            return returnValue;
        }
    }
    
    /// <summary>
    /// Chooses which stored min/max temperature pointers to reset. Cancel reuses code 32823 from
    /// Reset_ENUM16, and the mainboard pointer (242) precedes the measured one (241), so codes fall
    /// from index 1 to 2.
    /// </summary>
    public class ResetAddMinMaxValues_ENUM16 : IEDDEnumerationListProvider
    {
        
        public enum ResetAddMinMaxValues_ENUM16_List : uint
        {
            
            ResetAddMinMaxValues_Cancel = 32823,
            
            ResetAddMinMaxValues_MainboardTempPointer = 242,
            
            ResetAddMinMaxValues_MeasuredTempPointer = 241,
            
            /// <summary>
            /// All has code 295 and comes last at index 3; its code is not a sum or combination of
            /// 242 and 241, so it is a separate code, not a bit mask.
            /// </summary>
            ResetAddMinMaxValues_AllTempPointers = 295,
        }
        
        public EnumItemsList GetList()
        {
            // MainboardTempPointer is labeled "Main electronic temperature" and
            // MeasuredTempPointer "Medium temperature", so the labels and member names use
            // different wording for the same choices.
            EnumItemsList returnValue = new EnumItemsList(((IEnumListItem[])(new IEnumListItem[] {
                            new EnumListItem(((ushort)(0)), 32823, new LocalizedString("DeviceModelResources", "Cancel", "d6f4abf5-08bc-b1de-bfd6-c4d3c5c8bda4", "Cancel", "no description available", new object[0])),
                            new EnumListItem(((ushort)(1)), 242, new LocalizedString("DeviceModelResources", "MainElectronicTemperature", "b8cd92d3-cb8e-739c-93d4-a860a8ab97ce", "Main electronic temperature", "no description available", new object[0])),
                            new EnumListItem(((ushort)(2)), 241, new LocalizedString("DeviceModelResources", "MediumTemperature", "a5d58bd3-e29e-744a-2a61-2d3824390f84", "Medium temperature", "no description available", new object[0])),
                            new EnumListItem(((ushort)(3)), 295, new LocalizedString("DeviceModelResources", "All", "4a54ea6d-72ad-b1df-d0e3-d2ced0d7b617", "All", "no description available", new object[0]))})));
            return returnValue;
        }
    }
}
