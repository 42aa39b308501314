/*
 * Builds the decorator attribute arrays for fourteen items of DatasetParameterContainer. There is
 * one private static factory per item, and each call returns a new array. The array describes the
 * item's HART number, default, enumeration or range, validation rule, dependencies, label and user
 * level. The factories share no state except the static string passed to DatasetAffinityAttribute,
 * so each one can be edited on its own. Items that start with
 * DeviceReadableWritableAttribute(true,false) take UserLevelValidityAttribute; the rest take
 * UserLevelAttribute and, except SPV_Version_1, depend on STD_LockingState_1. Links between items
 * are plain strings, so the compiler never checks them against real item names.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.WirelessHART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.ISA_100_11_A.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// DataObject-container holding supported items for Dataset"ParameterContainer"
    /// </summary>
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Factory method to create the item "SPV_EventClassRangeCurrentOut_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_EventClassRangeCurrentOut_1_Attrs()
        {
            // The length of nine must equal the number of slots filled below. An extra assignment
            // throws IndexOutOfRangeException at run time, and a missing one leaves a null entry
            // in the returned array.
            var attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new CommunicationConfigHARTAttribute((short)568);
            attrs[1] = new ConstantHelpLinkAttribute("SPV_EventClassRangeCurrentOut_1_1.html");
            // The 16-bit default matches the 16-bit enumeration on the next line. The 8-bit and
            // 32-bit items below pair their defaults with enumerations of the same width, so
            // changing one width means changing the other.
            attrs[2] = new ConstantU16DefaultAttribute((ushort)0x8211);
            attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM16));
            // Every item in this file that has an enumerated list pairs it with
            // ConstraintAttribute over EDDEnumValidationRule.
            attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // STD_LockingState_1 is handed to the dependency class by name only. If that item is
            // renamed and this string is not, the link breaks without any compile error.
            attrs[5] = new DependencyAttribute(typeof(SPV_EventClassRangeCurrentOut_1_GlobalDep), new string[]{ "STD_LockingState_1" });
            // Because this factory is static, _String_UpDownloadDatasetParameter must be a static
            // or const member of the class. The same string and the number 3 recur on the Diag833
            // and Diag302 items, which are the only other items in this file that have a dataset
            // affinity.
            attrs[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_441", "0d3b723f-274c-f231-203c-184dfa032edb", "Assign behavior of diagnostic no. 441", "no description available");
            attrs[8] = new UserLevelAttribute(1,2);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_CurrentEventCategory_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_CurrentEventCategory_1_Attrs()
        {
            // Unlike the event-class items, this one has no dependency and no dataset affinity. It
            // begins with the read-write flags and has a byte default of 0.
            var attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)545);
            // Items without a help page pass an empty string. Items that have one use the item
            // name plus "_1.html", for example SPV_Diag833_SevStatusClass_1_1.html.
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU8DefaultAttribute((byte)0);
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "StatusSignal", "b8ad0fed-1010-8b96-d6ec-b6dcf381685e", "Status signal", "no description available");
            attrs[7] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_Diag833_SevStatusClass_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_Diag833_SevStatusClass_1_Attrs()
        {
            // Keeps the slot order of SPV_EventClassRangeCurrentOut_1 but uses a byte default of 2
            // and an 8-bit enumeration. SPV_Diag302_SevStatusClass_1 below follows the same
            // nine-slot pattern.
            var attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new CommunicationConfigHARTAttribute((short)612);
            attrs[1] = new ConstantHelpLinkAttribute("SPV_Diag833_SevStatusClass_1_1.html");
            attrs[2] = new ConstantU8DefaultAttribute((byte)2);
            attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8));
            attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[5] = new DependencyAttribute(typeof(SPV_Diag833_SevStatusClass_1_GlobalDep), new string[]{ "STD_LockingState_1" });
            attrs[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_833", "bc1c3c3c-8b3b-2203-3b1a-edecd5ca9ecb", "Assign behavior of diagnostic no. 833", "no description available");
            attrs[8] = new UserLevelAttribute(1,2);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_CurrentEventCategorySeparated_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_CurrentEventCategorySeparated_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            // The extra true argument to CommunicationConfigHARTAttribute appears only here and on
            // SPV_DiagnoseListeItemsNeedUpdate_1 (613). Every other item in this file uses the
            // single-argument form.
            attrs[1] = new CommunicationConfigHARTAttribute((short)614, true);
            attrs[2] = new ConstantHelpLinkAttribute("");
            // This default of 0x10 (16) is shared by the DiagItem2 and DiagItem5 categories.
            // SPV_CurrentEventCategory_1 defaults to 0, yet all four use EventCategory_ENUM8.
            attrs[3] = new ConstantU8DefaultAttribute((byte)0x10);
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // The label's last argument carries free description text here. Most other labels pass
            // "no description available".
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "StatusSignal", "1d25745c-716c-7ca2-9ee4-9befe8f5d106", "Status signal", "es wurde für ProTof entschieden im Header AMS, PDM, DTM den Timestamp für die CurrentCategory zu entfernen. Dieser neuer Parameter ersetzt SPV_Current Timestamp  und  SPV_CurrentEventCategory");
            attrs[7] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_TemperaturPointerAverage_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_TemperaturPointerAverage_1_Attrs()
        {
            // With ten slots this is the largest array in the file, because it adds a dynamic
            // default, a dynamic unit and a dependency to the display format and range rule.
            var attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)596);
            attrs[2] = new ConstantHelpLinkAttribute("");
            // The only default in this file supplied through DynamicFloatDefaultAttribute; every
            // other default uses a Constant…DefaultAttribute.
            attrs[3] = new DynamicFloatDefaultAttribute(-273.15f);
            attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.1f");
            // The extra 0.00001f argument to FloatMinMaxRule is the same on both float items in
            // this file, so changing it here alone makes them differ.
            attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            // The unit is dynamic here, whereas the clamping-voltage item fixes it to volts. The
            // following SU_Temperature_1 dependency is the only link this item has to another
            // item.
            attrs[6] = new DynamicUnitAttribute("DeviceModelResources", "_unit", "d2f9031f-a5ad-4895-98b8-915f7c6a476e", "unit", "UNIT");
            attrs[7] = new DependencyAttribute(typeof(SPV_TemperaturPointerAverage_1_GlobalDep), new string[]{ "SU_Temperature_1" });
            attrs[8] = new ConstantLabelAttribute("DeviceModelResources", "AverageValue", "13eef8ca-dcd6-b4b5-dfe6-cba2dccce708", "Average value", "Schleppzeiger Temperatur (IO-Module)");
            attrs[9] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_ClampingVoltagePointerAverage_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_ClampingVoltagePointerAverage_1_Attrs()
        {
            // Compared with the temperature average, this item sets no default and no dependency,
            // so eight slots suffice. Its unit is a ConstantUnitAttribute for volts.
            var attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)597);
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantEDDEditDisplayFormatAttribute("6.0f");
            attrs[4] = new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "cbdd0d04-fbe0-987e-b1c9-7366846b7f6e", "V", "UNIT");
            attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "AverageValue", "f9494175-7067-9ba8-8fcf-91e2d7e9da02", "Average value", "no description available");
            attrs[7] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_DiagnoseListeItemsNeedUpdate_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagnoseListeItemsNeedUpdate_1_Attrs()
        {
            // Only six slots: this item has no label, no default and no enumeration, just a
            // U32MinMaxRule and a refresh list.
            var attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)613, true);
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstraintAttribute(typeof(U32MinMaxRule));
            // The seven names to refresh are timestamp items. Each string must match an item name
            // exactly, because nothing checks the list when compiling.
            attrs[4] = new RefreshParametersAttribute(new string[]{ "SPV_CurrentTimestamp_1", "SPV_DiagItem1Timestamp_1", "SPV_DiagItem2Timestamp_1", "SPV_DiagItem3Timestamp_1", "SPV_DiagItem4Timestamp_1", "SPV_DiagItem5Timestamp_1", "SPV_PreviousTimestamp_1" });
            attrs[5] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_SimulateDiagCode_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_SimulateDiagCode_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new CommunicationConfigHARTAttribute((short)1014);
            attrs[1] = new ConstantHelpLinkAttribute("SPV_SimulateDiagCode_1_1.html");
            // The 32-bit default 0x80EC holds the same numeric value as the 16-bit default of
            // SPV_ResetTrackingPointer_1, but each is stored in its own width.
            attrs[2] = new ConstantU32DefaultAttribute((uint)0x80EC);
            // The only DynamicEDDEnumeratedListAttribute in this file; all other enumerations are
            // constant.
            attrs[3] = new DynamicEDDEnumeratedListAttribute(typeof(DiagCodeSimulation_ENUM32));
            attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[5] = new DependencyAttribute(typeof(SPV_SimulateDiagCode_1_GlobalDep), new string[]{ "STD_LockingState_1" });
            // A second DependencyAttribute on the same item. Unlike the plain item names
            // elsewhere, it names a path-style string beginning with "$.Parameters.", so it must
            // keep that exact form.
            attrs[6] = new DependencyAttribute(typeof(SimulationDiagnosisListDependency), new string[]{ "$.Parameters.PulseFrequencyState_ActInstance" });
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "SimulationDiagnosticEvent", "322c406a-6671-8695-c6e6-b79fded1edf6", "Simulation diagnostic event", "no description available");
            // The single-argument UserLevelAttribute(1) here contrasts with the two-argument (1,2)
            // form on the event-class items and with (2) on the reset item.
            attrs[8] = new UserLevelAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_ResetTrackingPointer_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_ResetTrackingPointer_1_Attrs()
        {
            // The reset item shares its 0x80EC default value with the diagnostic simulation item,
            // stored here as a 16-bit value to match ResetTrackingPointer_ENUM16.
            var attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new CommunicationConfigHARTAttribute((short)600);
            attrs[1] = new ConstantHelpLinkAttribute("");
            attrs[2] = new ConstantU16DefaultAttribute((ushort)0x80EC);
            attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(ResetTrackingPointer_ENUM16));
            attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[5] = new DependencyAttribute(typeof(SPV_ResetTrackingPointer_1_GlobalDep), new string[]{ "STD_LockingState_1" });
            // The refresh list includes this item itself together with the average, max and min
            // pointer items. The two average names match factories in this file, including the
            // "Temperatur" spelling of SPV_TemperaturPointerAverage_1, so renaming either item
            // must be repeated here.
            attrs[6] = new RefreshParametersAttribute(new string[]{ "SPV_ClampingVoltagePointerAverage_1", "SPV_ClampingVoltagePointerMax_1", "SPV_ClampingVoltagePointerMin_1", "SPV_ResetTrackingPointer_1", "SPV_TemperaturePointerMax_1", "SPV_TemperaturePointerMin_1", "SPV_TemperaturPointerAverage_1" });
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "ResetMinMaxValues", "1c3cec06-fb09-899b-d6d6-bfe8d1cee3b9", "Reset min/max values", "no description available");
            // UserLevelAttribute(2) appears only on this item in this file.
            attrs[8] = new UserLevelAttribute(2);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_Diag302_SevStatusClass_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_Diag302_SevStatusClass_1_Attrs()
        {
            // Same nine-slot pattern as Diag833: HART number, help link, byte default 2,
            // enumeration, enum rule, locking-state dependency, dataset affinity 3, label and
            // UserLevelAttribute(1,2).
            var attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new CommunicationConfigHARTAttribute((short)985);
            attrs[1] = new ConstantHelpLinkAttribute("SPV_Diag302_SevStatusClass_1_1.html");
            attrs[2] = new ConstantU8DefaultAttribute((byte)2);
            // Differs from Diag833 in its enumeration, EventClassAlarmWarning_ENUM8 rather than
            // EventClass_ENUM8, as well as in its HART number, help link and label.
            attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClassAlarmWarning_ENUM8));
            attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[5] = new DependencyAttribute(typeof(SPV_Diag302_SevStatusClass_1_GlobalDep), new string[]{ "STD_LockingState_1" });
            attrs[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_302", "bb1c3c3c-8b3b-2203-3b15-eaebd5ca99c8", "Assign behavior of diagnostic no. 302", "no description available");
            attrs[8] = new UserLevelAttribute(1,2);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_DiagItem2EventCategory_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem2EventCategory_1_Attrs()
        {
            // Matches SPV_DiagItem5EventCategory_1 slot for slot. Only the HART number (579 versus
            // 607), the label key and the label identifier differ.
            var attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)579);
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU8DefaultAttribute((byte)0x10);
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_2", "0213e7b1-1af0-b1ca-7fe2-cacad2dbd126", "Event category 2", "no description available");
            attrs[7] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_Version_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_Version_1_Attrs()
        {
            // Seven slots: this item has no read-write flags and no default. Instead it has a
            // fixed byte range and U8MinMaxRule.
            var attrs = new DataObjectDecoratorAttributeBase[7];
            attrs[0] = new CommunicationConfigHARTAttribute((short)525);
            attrs[1] = new ConstantHelpLinkAttribute("");
            // The range 0 to 0xff (255) covers every value a byte can hold, so narrowing it means
            // changing one of these two bounds.
            attrs[2] = new ConstantRangeAttribute((byte)0, (byte)0xff);
            attrs[3] = new ConstraintAttribute(typeof(U8MinMaxRule));
            // The only DependencyAttribute in this file given just a type, with no list of item
            // names.
            attrs[4] = new DependencyAttribute(typeof(SPV_Version_1_GlobalDep));
            attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "None", "53745586-7b95-4347-f820-f3fb15090d2e", "None", "no description available");
            attrs[6] = new UserLevelAttribute(1,2);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_DiagListItem3Union_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagListItem3Union_1_Attrs()
        {
            // A 32-bit item whose default is 0 and whose enumeration is DeviceStates_ENUM32, so
            // its default width matches its enumeration width.
            var attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)593);
            attrs[2] = new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html");
            attrs[3] = new ConstantU32DefaultAttribute((uint)0);
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // The ten names follow a five-by-two pattern: Failure, Check, Maintenance,
            // Out_Of_Specification and NotCategorized, each in a _Local and a _Local_MI form.
            // Adding a category means adding both strings.
            attrs[6] = new DependencyAttribute(typeof(SPV_DiagListItem3Union_1_DiagnosisDep), new string[]{ "Failure_DiagListItem3Union_Local", "Check_DiagListItem3Union_Local", "Maintenance_DiagListItem3Union_Local", "Out_Of_Specification_DiagListItem3Union_Local", "Failure_DiagListItem3Union_Local_MI", "Check_DiagListItem3Union_Local_MI", "Maintenance_DiagListItem3Union_Local_MI", "Out_Of_Specification_DiagListItem3Union_Local_MI", "NotCategorized_DiagListItem3Union_Local", "NotCategorized_DiagListItem3Union_Local_MI" });
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_3", "c1ead40a-0207-7ca0-cafc-a9cd962e4f6c", "Diagnostics 3", "no description available");
            attrs[8] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        /// <summary>
        /// Factory method to create the item "SPV_DiagItem5EventCategory_1"
        /// </summary>
        /// <returns>array holding the attributes</returns>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem5EventCategory_1_Attrs()
        {
            // Same eight-slot shape as the other event-category items: read-write flags, HART
            // number, empty help link, byte default 0x10, EventCategory_ENUM8, enum rule, label
            // and UserLevelValidityAttribute(1).
            var attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true,false);
            attrs[1] = new CommunicationConfigHARTAttribute((short)607);
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU8DefaultAttribute((byte)0x10);
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_5", "0213edb1-1af0-b1ca-7fe2-cacad2dbd126", "Event category 5", "no description available");
            attrs[7] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        
    }
}
