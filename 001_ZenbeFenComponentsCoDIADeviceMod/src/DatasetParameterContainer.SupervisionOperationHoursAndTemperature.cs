/*
 * Builds the attribute sets that describe a group of device parameters: an order-code string,
 * diagnostic event classes and categories, timestamps, the operating-hours string, temperature
 * maximum and minimum values and a clear-event-list command. Each private static method returns a
 * new array on every call and calls none of the others, so they share no state and need no call
 * order. Each array pairs a value source (string, unsigned-integer or float default) with the
 * validation that checks it (a regex, an enumeration list or a range), each backed by a
 * ConstraintAttribute naming the rule type. The arrays also carry the HART communication setting,
 * dependencies, refresh links, labels and user levels.
 */
using System.Runtime.CompilerServices;
using CoDIA.Extension.BasicDataTypes;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.DeviceDecoratorsAndAttributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.FILType;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.EDDDataTypes;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Collections;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects.FRule;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Describes the 20-character order-code string; its help link follows the pattern used
        /// across this file: the parameter name plus "_1.html".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceOrderIdent_1_Attrs()
        {
            // The default is padded with trailing spaces so it fits the 20-character cap. That cap
            // is set both by the regex ^.{0,20}$ and by EDDStringSizeAttribute(20), so a new
            // length must be changed in both places. The DependencyAttribute ties the value to
            // STD_LockingState_1 through STD_ENPDeviceOrderIdent_1_GlobalDep.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(84),
                new ConstantHelpLinkAttribute("STD_ENPDeviceOrderIdent_1_1.html"),
                new ConstantStringDefaultAttribute("- none -            "),
                new ConstantStringValidationRegexAttribute("^.{0,20}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(20),
                new DependencyAttribute(typeof(STD_ENPDeviceOrderIdent_1_GlobalDep), "STD_LockingState_1"),
                new ConstantLabelAttribute("DeviceModelResources", "OrderCodeX", "9deaeddb-12cd-a9bc-95dc-485367393a94", "Order code", "no description available"),
                new UserLevelAttribute(1, 3)
            };
        }
        /// <summary>
        /// Describes a 16-bit event-class value: the default is given as U16 to match
        /// EventClass_ENUM16, and EDDEnumValidationRule checks values against that list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_EventClassIncompHWConfiguration_1_Attrs()
        {
            // Unlike the order code, this array adds DatasetAffinityAttribute with the shared
            // _String_UpDownloadDatasetParameter value; only this method and
            // SPV_Diag834_SevStatusClass_1_Attrs carry it here. An empty help link is given rather
            // than omitting the attribute.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(559),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(33299),
                new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SPV_EventClassIncompHWConfiguration_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_252", "7aab8ba7-806e-0e10-3b35-d229fa5b4841", "Assign behavior of diagnostic no. 252", "no description available"),
                new UserLevelAttribute(3)
            };
        }
        /// <summary>
        /// Describes the operating-hours string. Like every array here that carries
        /// DeviceReadableWritableAttribute(true, false), it uses UserLevelValidityAttribute instead
        /// of UserLevelAttribute and has no lock-state dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_OperationHours_1_Attrs()
        {
            // The 14-character limit appears twice, in ^.{0,14}$ and EDDStringSizeAttribute(14).
            // The space-only default has to stay within it or StringRegexValidationMatchRule would
            // reject it. This is the only HART setting in the file with a second argument (true).
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(536, true),
                new ConstantHelpLinkAttribute("SPV_OperationHours_1_1.html"),
                new ConstantStringDefaultAttribute("              "),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(14),
                new ConstantLabelAttribute("DeviceModelResources", "OperatingTime", "c2ed01d6-f005-b4ba-5851-4c56786d7794", "Operating time", "Betriebsstundenzähler"),
                new ConstantHelpAttribute("DeviceModelResources", "OperatingTime_TT", "b9f5ddf5-fef9-aaa6-87c3-5d6c7a69799c", "Indicates how long the device has been in operation", "Betriebsstundenzähler"),
                new UserLevelValidityAttribute(1)
            };
        }
        /// <summary>
        /// Same shape as the 16-bit event-class array, but 8-bit: the default is U8 (2) to match
        /// EventClass_ENUM8, and the user level is given as (1, 2).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_Diag834_SevStatusClass_1_Attrs()
        {
            // Keep ConstantEDDEnumeratedListAttribute and the EDDEnumValidationRule constraint
            // together. The list supplies the allowed values, and the rule is what checks them.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(611),
                new ConstantHelpLinkAttribute("SPV_Diag834_SevStatusClass_1_1.html"),
                new ConstantU8DefaultAttribute(2),
                new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SPV_Diag834_SevStatusClass_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_834", "bd1c3c3c-8b3b-2203-3b1a-ededd5ca9ecb", "Assign behavior of diagnostic no. 834", "no description available"),
                new UserLevelAttribute(1, 2)
            };
        }
        /// <summary>
        /// Describes the timestamp of diagnostic item 1, with the same 14-character string rules as
        /// the operating-hours value.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem1Timestamp_1_Attrs()
        {
            // RefreshParametersAttribute names the event category and union of the same item,
            // SPV_DiagItem1EventCategory_1 and SPV_DiagListItem1Union_1. When copying this block
            // for another item, all three numbers must move together. The label key TimestampX is
            // shared by the three timestamp arrays; only the identifier string differs.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(569),
                new ConstantHelpLinkAttribute("SPV_DiagItem1Timestamp_1_1.html"),
                new ConstantStringDefaultAttribute("              "),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(14),
                new RefreshParametersAttribute(@"SPV_DiagItem1EventCategory_1", @"SPV_DiagListItem1Union_1"),
                new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "b3efbaee-0bf4-a7c5-c581-4f70632e4c87", "Timestamp", "no description available"),
                new UserLevelValidityAttribute(1)
            };
        }
        /// <summary>
        /// Describes a float maximum tied to SU_Temperature_1 through
        /// SPV_TemperaturePointerMax_1_GlobalDep, starting from a default of 0.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_TemperaturePointerMax_1_Attrs()
        {
            // The range from -3.4e+38 to 3.4e+38 is enforced by FloatMinMaxRule, which also
            // receives the extra .00001F argument. Both the default and the range are given as
            // Dynamic attributes, as is the unit, unlike the Constant defaults used elsewhere
            // here. The value is displayed with the format 6.1f.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(584),
                new ConstantHelpLinkAttribute(""),
                new DynamicFloatDefaultAttribute(0F),
                new DynamicRangeAttribute(-3.4e+38F, 3.4e+38F),
                new ConstantEDDEditDisplayFormatAttribute("6.1f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), .00001F),
                new DynamicUnitAttribute("DeviceModelResources", "_unit", "b2b1b4c4-b4a0-796c-749e-6f297680848d", "unit", "UNIT"),
                new DependencyAttribute(typeof(SPV_TemperaturePointerMax_1_GlobalDep), "SU_Temperature_1"),
                new ConstantLabelAttribute("DeviceModelResources", "MaximumValueX", "77e8e6fa-0bdf-b1c0-d4ea-b8dad2ccd990", "Maximum value", "Schleppzeiger Temperatur (IO-Module)"),
                new UserLevelAttribute(1, 5)
            };
        }
        /// <summary>
        /// Describes the clear-event-list command as a 16-bit value checked against
        /// DeleteData_ENUM16, gated by STD_LockingState_1 and open only at user level 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_ClearEventList_1_Attrs()
        {
            // Here RefreshParametersAttribute takes a leading number, 3000, and names this same
            // parameter, so the refresh points back at the command itself rather than at related
            // values as the timestamp arrays do.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(527),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(32823),
                new ConstantEDDEnumeratedListAttribute(typeof(DeleteData_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SPV_ClearEventList_1_GlobalDep), "STD_LockingState_1"),
                new RefreshParametersAttribute(3000, @"SPV_ClearEventList_1"),
                new ConstantLabelAttribute("DeviceModelResources", "ClearEventList", "a0f0f70a-eddb-b1c9-cc51-4046745c7776", "Clear event list", "no description available"),
                new UserLevelAttribute(3)
            };
        }
        /// <summary>
        /// Describes the 32-bit state value of diagnostic list item 2: a U32 default of 0 checked
        /// against DeviceStates_ENUM32.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagListItem2Union_1_Attrs()
        {
            // The dependency goes through SPV_DiagListItem2Union_1_DiagnosisDep rather than a
            // global dependency and lists ten names. These are five categories (Failure, Check,
            // Maintenance, Out_Of_Specification, NotCategorized), each in a _Local and a _Local_MI
            // form, so adding a category means adding both forms.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(592),
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new ConstantU32DefaultAttribute(0),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SPV_DiagListItem2Union_1_DiagnosisDep), "Failure_DiagListItem2Union_Local", "Check_DiagListItem2Union_Local", "Maintenance_DiagListItem2Union_Local", "Out_Of_Specification_DiagListItem2Union_Local", "Failure_DiagListItem2Union_Local_MI", "Check_DiagListItem2Union_Local_MI", "Maintenance_DiagListItem2Union_Local_MI", "Out_Of_Specification_DiagListItem2Union_Local_MI", "NotCategorized_DiagListItem2Union_Local", "NotCategorized_DiagListItem2Union_Local_MI"),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_2", "c1ead40a-0207-7ba0-cafc-a9cd952e4f6c", "Diagnostics 2", "no description available"),
                new UserLevelValidityAttribute(1)
            };
        }
        /// <summary>
        /// Describes the event category of diagnostic item 1: an 8-bit value with default 16
        /// checked against EventCategory_ENUM8. This is one of the values SPV_DiagItem1Timestamp_1
        /// names for refresh.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem1EventCategory_1_Attrs()
        {
            // There is no dependency entry, so unlike the event-class arrays its validity does not
            // hang on STD_LockingState_1.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(534),
                new ConstantHelpLinkAttribute(""),
                new ConstantU8DefaultAttribute(16),
                new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_1", "0213e5b1-1af0-b1ca-7fe2-cacad2dbd126", "Event category 1", "no description available"),
                new UserLevelValidityAttribute(1)
            };
        }
        /// <summary>
        /// Mirrors the maximum-value array for the minimum. It uses its own HART setting (587), a
        /// default of 1000 instead of 0 and separate unit and label identifier strings.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_TemperaturePointerMin_1_Attrs()
        {
            // The same FloatMinMaxRule constraint applies, so the 1000 default lies inside the
            // -3.4e+38 to 3.4e+38 range and passes it. The dependency again names
            // SU_Temperature_1, here through SPV_TemperaturePointerMin_1_GlobalDep.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(587),
                new ConstantHelpLinkAttribute(""),
                new DynamicFloatDefaultAttribute(1000F),
                new DynamicRangeAttribute(-3.4e+38F, 3.4e+38F),
                new ConstantEDDEditDisplayFormatAttribute("6.1f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), .00001F),
                new DynamicUnitAttribute("DeviceModelResources", "_unit", "b2b1b4c4-b4a0-796c-7c94-6f297680848d", "unit", "UNIT"),
                new DependencyAttribute(typeof(SPV_TemperaturePointerMin_1_GlobalDep), "SU_Temperature_1"),
                new ConstantLabelAttribute("DeviceModelResources", "MinimumValueX", "77e8e603-01df-b1c0-d4ea-b8dad2d4cf90", "Minimum value", "Schleppzeiger Temperatur (IO-Module)"),
                new UserLevelAttribute(1, 5)
            };
        }
        /// <summary>
        /// Describes the previous-event timestamp, with the 14-character string rules used by the
        /// other timestamps.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_PreviousTimestamp_1_Attrs()
        {
            // The refresh targets are SPV_PreviousEventCategory_1 and
            // SPV_PreviousSysConditionUnion_1, which follow a naming pattern different from the
            // numbered diagnostic items. Keep them in step with this parameter rather than with
            // the DiagItem ones.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(529),
                new ConstantHelpLinkAttribute("SPV_PreviousTimestamp_1_1.html"),
                new ConstantStringDefaultAttribute("              "),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(14),
                new RefreshParametersAttribute(@"SPV_PreviousEventCategory_1", @"SPV_PreviousSysConditionUnion_1"),
                new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "c7edeb05-fbf8-b8ae-5a8d-5e68396b6197", "Timestamp", "no description available"),
                new UserLevelValidityAttribute(1)
            };
        }
        /// <summary>
        /// Describes the timestamp of diagnostic item 5, following the same pattern as item 1 with
        /// HART setting 551.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem5Timestamp_1_Attrs()
        {
            // The refresh list must keep the item number 5 in both targets,
            // SPV_DiagItem5EventCategory_1 and SPV_DiagListItem5Union_1; a mismatched number would
            // leave the wrong item refreshed.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(551),
                new ConstantHelpLinkAttribute("SPV_DiagItem5Timestamp_1_1.html"),
                new ConstantStringDefaultAttribute("              "),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(14),
                new RefreshParametersAttribute(@"SPV_DiagItem5EventCategory_1", @"SPV_DiagListItem5Union_1"),
                new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "b3efbeee-0bf4-a7c5-c581-4f70632e4c87", "Timestamp", "no description available"),
                new UserLevelValidityAttribute(1)
            };
        }
        /// <summary>
        /// Describes the event category of diagnostic item 4, built exactly like the item 1
        /// category apart from the HART setting (605) and the label key and identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem4EventCategory_1_Attrs()
        {
            // Like the other event-category arrays, the value is 8-bit (U8 default 16) to match
            // EventCategory_ENUM8. It is gated by UserLevelValidityAttribute(1) alongside the
            // DeviceReadableWritableAttribute(true, false) marking.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(605),
                new ConstantHelpLinkAttribute(""),
                new ConstantU8DefaultAttribute(16),
                new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_4", "0213ebb1-1af0-b1ca-7fe2-cacad2dbd126", "Event category 4", "no description available"),
                new UserLevelValidityAttribute(1)
            };
        }
    }
}
