/*
 * Declares value fields of a partial device-parameter container and builds the attribute arrays
 * that describe thirteen of its supervision parameters: HART mapping, defaults, ranges, units,
 * display formats, validation rules, dependencies, labels and user levels. Each private static
 * *_Attrs method builds and returns a new fixed-size array, so the values a caller gets are
 * rebuilt on every call. Dependency and refresh attributes name other parameters by string, and
 * those strings match the public fields declared at the top of the class, so those fields are the
 * shared inputs that tie the descriptions together. Entries with DeviceReadableWritableAttribute
 * pair it with UserLevelValidityAttribute, while the other entries carry UserLevelAttribute
 * instead.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// The ten enumerated fields from here to NotCategorized_DiagListItem5Union_Local_MI are
        /// exactly the ten names passed to the dependency in SPV_DiagListItem5Union_1_Attrs,
        /// covering five categories each in a plain and an _MI form; renaming one means editing
        /// that string list too.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Failure_DiagListItem5Union_Local;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Failure_DiagListItem5Union_Local_MI;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Maintenance_DiagListItem5Union_Local;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Maintenance_DiagListItem5Union_Local_MI;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Check_DiagListItem5Union_Local;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Check_DiagListItem5Union_Local_MI;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Out_Of_Specification_DiagListItem5Union_Local;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject Out_Of_Specification_DiagListItem5Union_Local_MI;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject NotCategorized_DiagListItem5Union_Local;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject NotCategorized_DiagListItem5Union_Local_MI;
        /// <summary>
        /// Named, together with STD_LockingState_1, as an input of the dependency in
        /// SPV_EventClassRangePulseOut_1_Attrs, so the string there must track this field name.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDU32DataObject PulseFrequencyState_ActInstance;
        /// <summary>
        /// Referenced by name in the dependencies of the alarm delay, the three
        /// Diag*_SevStatusClass entries, the pulse-out event class and the filter options, so it is
        /// the input those six entries share.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDBitEnumerated16DataObject STD_LockingState_1;
        /// <summary>
        /// This field and the next are the two names listed in the RefreshParametersAttribute of
        /// SPV_DiagItem2Timestamp_1_Attrs.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject SPV_DiagListItem2Union_1;
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated8DataObject SPV_DiagItem2EventCategory_1;
        /// <summary>
        /// SPV_PreviousSysConditionUnion_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_PreviousSysConditionUnion_1_Attrs()
        {
            // Array length must equal the number of slots filled below: a larger size leaves
            // trailing null entries, a smaller one throws IndexOutOfRangeException at the first
            // extra index. The same rule holds for every *_Attrs method here.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[8];
            coll[0] = new DeviceReadableWritableAttribute(true, false);
            coll[1] = new CommunicationConfigHARTAttribute(590);
            coll[2] = new ConstantHelpLinkAttribute("SPV_PreviousSysConditionUnion_1_1.html");
            // Default 0 sits in a 32-bit slot that matches the DeviceStates_ENUM32 list given in
            // the next entry.
            coll[3] = new ConstantU32DefaultAttribute(0);
            coll[4] = new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            // Label arguments are a resource set, a resource key, an identifier and two fixed
            // texts; later entries follow the same argument order.
            coll[6] = new ConstantLabelAttribute("DeviceModelResources", "PreviousDiagnostics", "255f546f-453d-fd26-3600-cbe1eceda606", "Previous diagnostics", "no description available");
            coll[7] = new UserLevelValidityAttribute(1);
            return coll;
        }

        /// <summary>
        /// SPV_AlarmDelay_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_AlarmDelay_1_Attrs()
        {
            // Ten slots: unlike the diagnostic-state entries, this one has no default attribute
            // but adds range, display format, unit, dependency and dataset affinity.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[10];
            coll[0] = new CommunicationConfigHARTAttribute(586);
            coll[1] = new ConstantHelpLinkAttribute("SPV_AlarmDelay_1_1.html");
            // Allowed values run from 0 to 60, in the seconds unit set two entries further down.
            coll[2] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 60F);
            // Read as a printf-style pattern, 6.0f means width 6 and no decimals, so an entered
            // 12.7 is shown as 13, padded to six characters.
            coll[3] = new ConstantEDDEditDisplayFormatAttribute("6.0f");
            coll[4] = new ConstantUnitAttribute("DeviceModelResources", "Second_s", "5a83a495-5179-45e7-0202-0af71503e724", "s", "UNIT");
            // FloatMinMaxRule is attached next to the 0 to 60 range above, with 0.00001F passed to
            // it as an extra argument; the clamping voltage entries use the same pairing with
            // their own range.
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            // The dependency type gets one named input, the locking state field; the string must
            // keep matching that field's name.
            coll[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_AlarmDelay_1_GlobalDep), "STD_LockingState_1");
            // Same dataset affinity as the three Diag*_SevStatusClass entries and the pulse-out
            // event class; all five also depend on STD_LockingState_1.
            coll[7] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            coll[8] = new ConstantLabelAttribute("DeviceModelResources", "AlarmDelayX", "c3d985a0-8c57-3423-6581-5170486d7d64", "Alarm delay", "Alarmverzögerung");
            // UserLevelAttribute(1, 2) is shared with the other configurable entries here except
            // the two clamping voltage pointers, which use (1, 5).
            coll[9] = new UserLevelAttribute(1, 2);
            return coll;
        }

        /// <summary>
        /// SPV_DiagListItem5Union_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagListItem5Union_1_Attrs()
        {
            // Nine slots: the same layout as the previous and current system condition entries
            // plus one dependency entry.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[9];
            coll[0] = new DeviceReadableWritableAttribute(true, false);
            coll[1] = new CommunicationConfigHARTAttribute(595);
            coll[2] = new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html");
            coll[3] = new ConstantU32DefaultAttribute(0);
            coll[4] = new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            // The ten strings are the ten DiagListItem5 fields declared at the top, in a different
            // order from their declarations; this is the only entry here whose dependency reads
            // more than two fields.
            coll[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_DiagListItem5Union_1_DiagnosisDep), "Failure_DiagListItem5Union_Local", "Check_DiagListItem5Union_Local", "Maintenance_DiagListItem5Union_Local", "Out_Of_Specification_DiagListItem5Union_Local", "Failure_DiagListItem5Union_Local_MI", "Check_DiagListItem5Union_Local_MI", "Maintenance_DiagListItem5Union_Local_MI", "Out_Of_Specification_DiagListItem5Union_Local_MI", "NotCategorized_DiagListItem5Union_Local", "NotCategorized_DiagListItem5Union_Local_MI");
            coll[7] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_5", "c1ead40a-0207-7ea0-cafc-a9cd982e4f6c", "Diagnostics 5", "no description available");
            coll[8] = new UserLevelValidityAttribute(1);
            return coll;
        }

        /// <summary>
        /// SPV_ClampingVoltagePointerMax_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_ClampingVoltagePointerMax_1_Attrs()
        {
            // The maximum and minimum pointer entries have the same ten-slot layout and the same 0
            // to 50 range, and differ in HART number, default, unit identifier, dependency type
            // and label.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[10];
            coll[0] = new CommunicationConfigHARTAttribute(582);
            coll[1] = new ConstantHelpLinkAttribute("");
            // Default 0 is the bottom of the 0 to 50 range, while the minimum pointer defaults to
            // 50, the top of the same range.
            coll[2] = new ConstantFloatDefaultAttribute(0F);
            coll[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 50F);
            coll[4] = new ConstantEDDEditDisplayFormatAttribute("6.0f");
            coll[5] = new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "b6f0f9d3-f3d1-394d-5273-7366846b7f7a", "V", "UNIT");
            coll[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            // Unlike the other dependencies in this class, this one and the minimum pointer's list
            // no named input fields, only the dependency type.
            coll[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_ClampingVoltagePointerMax_1_GlobalDep));
            coll[8] = new ConstantLabelAttribute("DeviceModelResources", "MaximumValueX", "16434bf5-caf9-83aa-d6d9-bde1dfcdda07", "Maximum value", "Schleppzeiger der Klemmenspannung");
            // User level (1, 5) is used only by the two clamping voltage entries in this class.
            coll[9] = new UserLevelAttribute(1, 5);
            return coll;
        }

        /// <summary>
        /// SPV_OperationHoursSinceReset_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_OperationHoursSinceReset_1_Attrs()
        {
            // A 14-character string parameter: default, regex, regex rule and size attribute all
            // agree on the length of 14.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[9];
            coll[0] = new DeviceReadableWritableAttribute(true, false);
            // The only HART configuration in this class that passes a second argument, true, next
            // to the number.
            coll[1] = new CommunicationConfigHARTAttribute(535, true);
            coll[2] = new ConstantHelpLinkAttribute("SPV_OperationHoursSinceReset_1_1.html");
            // The default is fourteen spaces, so its length of 14 matches both the {0,14} pattern
            // and the size of 14 set below.
            coll[3] = new ConstantStringDefaultAttribute("              ");
            // Anchored at both ends, so the whole value must be 0 to 14 characters; a 15-character
            // string fails, and in .NET the dot does not match a newline by default, so a value
            // with a line break fails too.
            coll[4] = new ConstantStringValidationRegexAttribute("^.{0,14}$");
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Constraints.StringRegexValidationMatchRule));
            // Keep this size equal to the upper bound in the regex and the length of the default;
            // changing one alone lets them disagree.
            coll[6] = new EDDStringSizeAttribute(14);
            coll[7] = new ConstantLabelAttribute("DeviceModelResources", "OperatingTimeFromRestart", "215e3813-6b58-0a20-325f-314650c1be10", "Operating time from restart", "Betriebsstundenzähler seit dem letzten Aufstarten");
            coll[8] = new UserLevelValidityAttribute(1);
            return coll;
        }

        /// <summary>
        /// SPV_Diag835_SevStatusClass_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_Diag835_SevStatusClass_1_Attrs()
        {
            // The entries for diagnostics 835, 937 and 832 share one nine-slot layout and differ
            // only in HART number, dependency type and label text; an edit to one shape usually
            // belongs in all three.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[9];
            coll[0] = new CommunicationConfigHARTAttribute(610);
            coll[1] = new ConstantHelpLinkAttribute("SPV_Diag835_SevStatusClass_1_1.html");
            // Default 2 is stored as an 8-bit value, matching the EventClass_ENUM8 list in the
            // next slot, which EDDEnumValidationRule checks against.
            coll[2] = new ConstantU8DefaultAttribute(2);
            coll[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8));
            coll[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_Diag835_SevStatusClass_1_GlobalDep), "STD_LockingState_1");
            coll[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            coll[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_835", "be1c3c3c-8b3b-2203-3b1a-edeed5ca9ecb", "Assign behavior of diagnostic no. 835", "no description available");
            coll[8] = new UserLevelAttribute(1, 2);
            return coll;
        }

        /// <summary>
        /// SPV_DiagItem2Timestamp_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem2Timestamp_1_Attrs()
        {
            // Same string layout as the operating-hours entry, with fourteen-space default, {0,14}
            // regex and size 14, plus one refresh attribute, giving ten slots.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[10];
            coll[0] = new DeviceReadableWritableAttribute(true, false);
            coll[1] = new CommunicationConfigHARTAttribute(564);
            coll[2] = new ConstantHelpLinkAttribute("SPV_DiagItem2Timestamp_1_1.html");
            coll[3] = new ConstantStringDefaultAttribute("              ");
            coll[4] = new ConstantStringValidationRegexAttribute("^.{0,14}$");
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Constraints.StringRegexValidationMatchRule));
            coll[6] = new EDDStringSizeAttribute(14);
            // Names the two diagnostic-item fields declared at the top; those field names and
            // these strings must stay identical.
            coll[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute("SPV_DiagItem2EventCategory_1", "SPV_DiagListItem2Union_1");
            coll[8] = new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "b3efbbee-0bf4-a7c5-c581-4f70632e4c87", "Timestamp", "no description available");
            coll[9] = new UserLevelValidityAttribute(1);
            return coll;
        }

        /// <summary>
        /// SPV_CurrentSysConditionUnion_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_CurrentSysConditionUnion_1_Attrs()
        {
            // Same attribute set as the previous system condition entry, with HART number 589
            // instead of 590 and its own help link and label; neither has a dependency.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[8];
            coll[0] = new DeviceReadableWritableAttribute(true, false);
            coll[1] = new CommunicationConfigHARTAttribute(589);
            coll[2] = new ConstantHelpLinkAttribute("SPV_CurrentSysConditionUnion_1_1.html");
            coll[3] = new ConstantU32DefaultAttribute(0);
            coll[4] = new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            coll[6] = new ConstantLabelAttribute("DeviceModelResources", "ActualDiagnostics", "384a7135-334a-a6ba-d7f5-b6bfecbede05", "Actual diagnostics", "no description available");
            coll[7] = new UserLevelValidityAttribute(1);
            return coll;
        }

        /// <summary>
        /// SPV_ClampingVoltagePointerMin_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_ClampingVoltagePointerMin_1_Attrs()
        {
            // Mirror of the maximum pointer entry; keep the range, display format and rule
            // argument in step between the two.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[10];
            coll[0] = new CommunicationConfigHARTAttribute(588);
            coll[1] = new ConstantHelpLinkAttribute("");
            // Default 50 is the top of the 0 to 50 range set in the next slot.
            coll[2] = new ConstantFloatDefaultAttribute(50F);
            coll[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 50F);
            coll[4] = new ConstantEDDEditDisplayFormatAttribute("6.0f");
            coll[5] = new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "bee6f9d3-f3d1-394d-5273-7366846b7f7a", "V", "UNIT");
            coll[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            coll[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_ClampingVoltagePointerMin_1_GlobalDep));
            coll[8] = new ConstantLabelAttribute("DeviceModelResources", "MinimumValueX", "164b41f5-caf9-83b2-ccd9-bde1dfcdda07", "Minimum value", "no description available");
            coll[9] = new UserLevelAttribute(1, 5);
            return coll;
        }

        /// <summary>
        /// SPV_EventClassRangePulseOut_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_EventClassRangePulseOut_1_Attrs()
        {
            // The 16-bit default 33297 is paired with EventClass_ENUM16, and the same enum
            // validation rule as the 8-bit event class entries applies.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[10];
            coll[0] = new CommunicationConfigHARTAttribute(580);
            // The only entry here marked NotVisibleAttribute, which also pushes the later slots
            // one position down.
            coll[1] = new NotVisibleAttribute();
            coll[2] = new ConstantHelpLinkAttribute("SPV_EventClassRangePulseOut_1_1.html");
            coll[3] = new ConstantU16DefaultAttribute(33297);
            coll[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM16));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            // Two named inputs, the pulse frequency state and the locking state, both declared as
            // fields at the top of the class.
            coll[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_EventClassRangePulseOut_1_GlobalDep), "PulseFrequencyState_ActInstance", "STD_LockingState_1");
            coll[7] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            coll[8] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_443", "2c1b3f5f-2f6f-0522-1e3e-d81325ced3c6", "Assign behavior of diagnostic no. 443", "no description available");
            coll[9] = new UserLevelAttribute(1, 2);
            return coll;
        }

        /// <summary>
        /// SPV_FilterOptions_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_FilterOptions_1_Attrs()
        {
            // Filter options depend on the locking state like the configurable entries, but carry
            // NotPersistentAttribute and no dataset affinity.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[9];
            // The only entry in this class marked NotPersistentAttribute.
            coll[0] = new NotPersistentAttribute();
            coll[1] = new CommunicationConfigHARTAttribute(538);
            coll[2] = new ConstantHelpLinkAttribute("SPV_FilterOptions_1_1.html");
            // Default 255 is the largest 8-bit value and is paired with FilterOptions_ENUM8 in the
            // next slot.
            coll[3] = new ConstantU8DefaultAttribute(255);
            coll[4] = new ConstantEDDEnumeratedListAttribute(typeof(FilterOptions_ENUM8));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            coll[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_FilterOptions_1_GlobalDep), "STD_LockingState_1");
            coll[7] = new ConstantLabelAttribute("DeviceModelResources", "FilterOptions", "83f50df9-0c03-bb41-2a7f-2a697b7e6ea3", "Filter options", "no description available");
            coll[8] = new UserLevelAttribute(1, 2);
            return coll;
        }

        /// <summary>
        /// SPV_Diag937_SevStatusClass_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_Diag937_SevStatusClass_1_Attrs()
        {
            // Same shape as the diagnostic 835 entry, with HART number 616 and its own dependency
            // type and label.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[9];
            coll[0] = new CommunicationConfigHARTAttribute(616);
            coll[1] = new ConstantHelpLinkAttribute("SPV_Diag937_SevStatusClass_1_1.html");
            coll[2] = new ConstantU8DefaultAttribute(2);
            coll[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8));
            coll[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_Diag937_SevStatusClass_1_GlobalDep), "STD_LockingState_1");
            coll[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            coll[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_937", "c01c3c3c-8b3b-2203-3b1b-edf0d5ca9fcb", "Assign behavior of diagnostic no. 937", "no description available");
            coll[8] = new UserLevelAttribute(1, 2);
            return coll;
        }

        /// <summary>
        /// SPV_Diag832_SevStatusClass_1_1 (ConstantHelpLink's Original value)
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_Diag832_SevStatusClass_1_Attrs()
        {
            // Same shape as the diagnostic 835 and 937 entries, with HART number 609, which puts
            // its HART number just below the one used for diagnostic 835.
            DataObjectDecoratorAttributeBase[] coll = new DataObjectDecoratorAttributeBase[9];
            coll[0] = new CommunicationConfigHARTAttribute(609);
            coll[1] = new ConstantHelpLinkAttribute("SPV_Diag832_SevStatusClass_1_1.html");
            coll[2] = new ConstantU8DefaultAttribute(2);
            coll[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8));
            coll[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            coll[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(SPV_Diag832_SevStatusClass_1_GlobalDep), "STD_LockingState_1");
            coll[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            coll[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignLevelOfEventNoX_832", "bb1c3c3c-8b3b-2203-3b1a-edebd5ca9ecb", "Assign behavior of diagnostic no. 832", "no description available");
            coll[8] = new UserLevelAttribute(1, 2);
            return coll;
        }
    }
}
