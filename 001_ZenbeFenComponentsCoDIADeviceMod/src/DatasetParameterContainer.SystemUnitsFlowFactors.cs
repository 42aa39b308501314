/*
 * Supplies the per-parameter attribute sets for a HART device model as static factory methods on a
 * partial container class. Each method returns a newly built array of decorator attributes that
 * tells the framework how one parameter is read, addressed over HART, given a default, validated,
 * labelled, limited to user levels and linked to other parameters. The methods share no mutable
 * state; the two unit selectors also read the class member _String_UpDownloadDatasetParameter.
 * There are three shapes here: 14-character strings checked by regex and size, float factors and
 * an offset checked by FloatMinMaxRule, and enumerated unit selectors with dependency and refresh
 * lists.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

    public partial class DatasetParameterContainer : DataObjectContainerBase {
        /// <summary>
        /// Attributes for a diagnostic-item timestamp string; the array and every attribute in it
        /// are created anew on each call, so one caller's result is never shared with another.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_DiagItem4Timestamp_1_Attrs() {
            // The regex ^.{0,14}$ and the EDD size of 14 state the same limit, so a 15-character
            // value fails the regex while an empty string passes it. The default is a run of
            // spaces, not empty, and an update names two other parameters to refresh.
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new CommunicationConfigHARTAttribute((short)555), // onlineAccess
                new ConstantHelpLinkAttribute("SPV_DiagItem4Timestamp_1_1.html"),
                new ConstantStringDefaultAttribute("              "),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute((ushort)14),
                new RefreshParametersAttribute("SPV_DiagItem4EventCategory_1", "SPV_DiagListItem4Union_1"),// onUpdate
                new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "b3efbdee-0bf4-a7c5-c581-4f70632e4c87", "Timestamp", "no description available"),
                new UserLevelValidityAttribute(1) }; // userLevels
        }
        /// <summary>
        /// Built the same way as the method above, with the same read/write flags, space-filled
        /// default, 14-character limit and user level 1. Only the HART number, help page, label
        /// identifier and the two refreshed parameters differ.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SPV_CurrentTimestamp_1_Attrs() {
            // The label reuses the resource key TimestampX with its own identifier, so the two
            // timestamps show the same text while keeping separate label entries.
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new CommunicationConfigHARTAttribute((short)574), // onlineAccess
                new ConstantHelpLinkAttribute("SPV_CurrentTimestamp_1_1.html"),
                new ConstantStringDefaultAttribute("              "),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute((ushort)14),
                new RefreshParametersAttribute("SPV_CurrentEventCategory_1", "SPV_CurrentSysConditionUnion_1"),// onUpdate
                new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "bedc02f5-000a-a143-6690-403d745c729a", "Timestamp", "no description available"),
                new UserLevelValidityAttribute(1) }; // userLevels
        }
        /// <summary>
        /// A user-defined unit text, marked NotPrintable, with an empty help link, no label and
        /// user level 5. Its default "UserCrVol./min" has exactly 14 characters, so it just passes
        /// both ^.{0,14}$ and the size of 14; one more character and the default would fail its own
        /// constraint.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerMinuteText_1_Attrs() {
            // Unlike the timestamp strings, this set has no RefreshParametersAttribute, so
            // changing the text names no other parameter to refresh.
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)477), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantStringDefaultAttribute("UserCrVol./min"),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute((ushort)14),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// Same shape as the text above; the default "User mass/d" has 11 characters, leaving 3 of
        /// the 14 the regex and EDD size allow.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerDay_1_Attrs() {
            // The HART number 448 differs from the other user texts and factors in this class.
            // Every CommunicationConfigHARTAttribute in these methods receives a different value.
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)448), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantStringDefaultAttribute("User mass/d"),
                new ConstantStringValidationRegexAttribute("^.{0,14}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute((ushort)14),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// A float factor parameter with default 1f, edit format "6.4f" and a FloatMinMaxRule
        /// constraint that is given the single value 0.00001f. The default of 1f is larger than
        /// that value.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerMinuteFactor_1_Attrs() {
            // The constraint's bound is passed as a float literal next to the rule type, the same
            // way the enum selectors pass only a rule type to ConstraintAttribute.
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)443), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantFloatDefaultAttribute(1f),
                new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// Its attribute list matches the mass-per-minute factor in every entry except the HART
        /// number. The four factor methods in this class differ only in that number: 443, 458, 446
        /// and 464.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserVolumeFlowPerSecondFactor_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)458), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantFloatDefaultAttribute(1f),
                new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// Hour-based mass factor; same default 1f, "6.4f" format and 0.00001f rule argument as the
        /// other factors.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerHourFactor_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)446), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantFloatDefaultAttribute(1f),
                new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// Hour-based volume factor, again matching the other three factor methods apart from HART
        /// number 464.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserVolumeFlowPerHourFactor_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)464), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantFloatDefaultAttribute(1f),
                new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// Selector for the corrected volume flow unit, an unsigned 16-bit enumerated value
        /// defaulting to 1594 and checked by EDDEnumValidationRule against StdVolumeFlow_ENUM16. It
        /// has no DeviceReadableWritableAttribute or NotPrintableAttribute, and it uses
        /// UserLevelAttribute(1,2) rather than UserLevelValidityAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_CorrVolumeFlow_1_Attrs() {
            // The global dependency names STD_LockingState_1 and the four corrected-volume user
            // unit texts for day, hour, minute and second. All 18 names in the onUpdate list
            // reappear in the onOfflineUnit list. That list begins with SU_CorrVolumeFlow_1_Local
            // and adds the user factor and offset parameters and the input selectors, so a change
            // to one list leaves the other out of step.
            return new DataObjectDecoratorAttributeBase[] {
                new CommunicationConfigHARTAttribute((short)434), // onlineAccess
                new ConstantHelpLinkAttribute("SU_CorrVolumeFlow_1_1.html"),
                new ConstantU16DefaultAttribute(1594),
                new DynamicEDDEnumeratedListAttribute(typeof(StdVolumeFlow_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SU_CorrVolumeFlow_1_GlobalDep),"STD_LockingState_1","SU_UserCorrVolumeFlowPerDayText_1","SU_UserCorrVolumeFlowPerHourText_1","SU_UserCorrVolumeFlowPerMinuteText_1","SU_UserCorrVolumeFlowPerSecondText_1"),// globalDependencies
                new RefreshParametersAttribute("FLOW_LowFlowLimit_1","PFS_FrequencyMinValue_1","DISP_Value03_100Percent_1","DISP_Value01_100Percent_1","HO_QvValue_1","MID_RawCorrVolumeFlow_1","PFS_StateSwitchOnValue_1","HO_SvValue_1","DISP_Value03_0Percent_1","DISP_Value01_0Percent_1","PFS_FrequencyMaxValue_1","HO_TvValue_1","FLOW_Out4Value_1","CO_Input04mA_1","PFS_StateSwitchOffValue_1","CO_Input20mA_1","HO_PvValue_1","FLOW_SimulationValue_1"),// onUpdate
                new DependencyAttribute(typeof(SU_CorrVolumeFlow_1_OfflineUnitDep),"SU_CorrVolumeFlow_1_Local","PFS_FrequencyMinValue_1","DISP_Value03_100Percent_1","HO_QvValue_1","MID_RawCorrVolumeFlow_1","PFS_StateSwitchOnValue_1","DISP_Value01_0Percent_1","HO_TvValue_1","DISP_Value01_100Percent_1","HO_PvValue_1","CO_Input20mA_1","PFS_FrequencyMaxValue_1","FLOW_SimulationValue_1","HO_SvValue_1","DISP_Value03_0Percent_1","CO_Input04mA_1","PFS_StateSwitchOffValue_1","FLOW_LowFlowLimit_1","FLOW_Out4Value_1","SU_UserCorrVolumeFlowPerSecondFact_1","SU_UserCorrVolumeFlowPerSecondOff_1","SU_UserCorrVolumeFlowPerMinuteFact_1","SU_UserCorrVolumeFlowPerMinuteOff_1","SU_UserCorrVolumeFlowPerHourFact_1","SU_UserCorrVolumeFlowPerHourOff_1","SU_UserCorrVolumeFlowPerDayFact_1","SU_UserCorrVolumeFlowPerDayOff_1","PFS_FrequencyInputSelector_1","DISP_InputSelector03_1","HO_QVSelector_1","PFS_LimitCheckSelector_1","DISP_InputSelector01_1","HO_TVSelector_1","HO_PVSelector_1","CO_InputSelector_1","FLOW_SimulationSelector_1","HO_SVSelector_1","FLOW_FlowMonitoringSelector_1"),// onOfflineUnit
                new DatasetAffinityAttribute(3,_String_UpDownloadDatasetParameter), // upDownloadSegments
                new ConstantLabelAttribute("DeviceModelResources", "CorrectedVolumeFlowUnit", "43e7edc3-0902-c1b3-98a9-bce7feb3e6f7", "Corrected volume flow unit", "no description available"),
                new ConstantHelpAttribute("DeviceModelResources", "CorrectedVolumeFlowUnit_TT", "13371f0e-fb07-a387-8bdf-eef2c0d8dc1d", "Select corrected volume flow unit", "no description available"),
                new UserLevelAttribute(1,2) }; // userLevels
        }
        /// <summary>
        /// Offline counterpart of the corrected volume flow selector. It carries the same default
        /// 1594, enum list and validation, but has no HART number, refresh list, dependencies,
        /// label or user level, and it is the first name in the selector's onOfflineUnit
        /// dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_CorrVolumeFlow_1_Local_Attrs() {
            // Because the default and enum type are repeated here rather than shared, the two
            // values must match the selector's 1594 and StdVolumeFlow_ENUM16 for both to accept
            // the same values.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(1594),
                new DynamicEDDEnumeratedListAttribute(typeof(StdVolumeFlow_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) };
        }
        /// <summary>
        /// Offset for the volume-per-minute user unit, and a member of the onOfflineUnit list of
        /// SU_VolumeFlow_1. It shares the factors' "6.4f" format, FloatMinMaxRule argument 0.00001f
        /// and user level 5, but sets no ConstantFloatDefaultAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserVolumeFlowPerMinuteOffset_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new DeviceReadableWritableAttribute(true,false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute((short)462), // onlineAccess
                new ConstantHelpLinkAttribute(""),
                new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f),
                new UserLevelValidityAttribute(5) }; // userLevels
        }
        /// <summary>
        /// Selector for the volume flow unit, laid out like the corrected one but with default 1353
        /// and the VolumeFlow_ENUM16 list. Its dependency classes are SU_VolumeFlow_1_GlobalDep and
        /// SU_VolumeFlow_1_OfflineUnitDep.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_VolumeFlow_1_Attrs() {
            // All 19 onUpdate names, including MID_FilteredVolumeFlow_1, MID_RawVolumeFlow_1 and
            // FLOW_Out1Value_1, reappear in the onOfflineUnit list after SU_VolumeFlow_1_Local.
            // That list also names the Factor and Offset parameters for second, minute, hour and
            // day, among them the per-second, per-minute and per-hour ones built in this class.
            // Both selectors pass 3 and the same class member to DatasetAffinityAttribute.
            return new DataObjectDecoratorAttributeBase[] {
                new CommunicationConfigHARTAttribute((short)451), // onlineAccess
                new ConstantHelpLinkAttribute("SU_VolumeFlow_1_1.html"),
                new ConstantU16DefaultAttribute(1353),
                new DynamicEDDEnumeratedListAttribute(typeof(VolumeFlow_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SU_VolumeFlow_1_GlobalDep),"STD_LockingState_1","SU_UserVolumeFlowPerDayText_1","SU_UserVolumeFlowPerHourText_1","SU_UserVolumeFlowPerMinuteText_1","SU_UserVolumeFlowPerSecondText_1"),// globalDependencies
                new RefreshParametersAttribute("FLOW_LowFlowLimit_1","FLOW_Out1Value_1","PFS_FrequencyMinValue_1","DISP_Value03_100Percent_1","DISP_Value01_100Percent_1","HO_QvValue_1","PFS_StateSwitchOnValue_1","HO_SvValue_1","DISP_Value03_0Percent_1","DISP_Value01_0Percent_1","PFS_FrequencyMaxValue_1","HO_TvValue_1","CO_Input04mA_1","PFS_StateSwitchOffValue_1","CO_Input20mA_1","HO_PvValue_1","MID_FilteredVolumeFlow_1","FLOW_SimulationValue_1","MID_RawVolumeFlow_1"),// onUpdate
                new DependencyAttribute(typeof(SU_VolumeFlow_1_OfflineUnitDep),"SU_VolumeFlow_1_Local","PFS_FrequencyMinValue_1","DISP_Value03_100Percent_1","HO_QvValue_1","PFS_StateSwitchOnValue_1","DISP_Value01_0Percent_1","HO_TvValue_1","FLOW_Out1Value_1","DISP_Value01_100Percent_1","HO_PvValue_1","CO_Input20mA_1","PFS_FrequencyMaxValue_1","MID_FilteredVolumeFlow_1","FLOW_SimulationValue_1","HO_SvValue_1","DISP_Value03_0Percent_1","CO_Input04mA_1","MID_RawVolumeFlow_1","PFS_StateSwitchOffValue_1","FLOW_LowFlowLimit_1","SU_UserVolumeFlowPerSecondFactor_1","SU_UserVolumeFlowPerSecondOffset_1","SU_UserVolumeFlowPerMinuteFactor_1","SU_UserVolumeFlowPerMinuteOffset_1","SU_UserVolumeFlowPerHourFactor_1","SU_UserVolumeFlowPerHourOffset_1","SU_UserVolumeFlowPerDayFactor_1","SU_UserVolumeFlowPerDayOffset_1","PFS_FrequencyInputSelector_1","DISP_InputSelector03_1","HO_QVSelector_1","PFS_LimitCheckSelector_1","DISP_InputSelector01_1","HO_TVSelector_1","HO_PVSelector_1","CO_InputSelector_1","FLOW_SimulationSelector_1","HO_SVSelector_1","FLOW_FlowMonitoringSelector_1"),// onOfflineUnit
                new DatasetAffinityAttribute(3,_String_UpDownloadDatasetParameter), // upDownloadSegments
                new ConstantLabelAttribute("DeviceModelResources", "VolumeFlowUnit", "a6f205fa-5e85-2b56-6e8c-7a685e6f787c", "Volume flow unit", "no description available"),
                new ConstantHelpAttribute("DeviceModelResources", "VolumeFlowUnit_TT", "bef902c2-d3c4-465d-6e9d-6f527c6a6180", "Select volume flow unit", "no description available"),
                new UserLevelAttribute(1,2) }; // userLevels
        }
    }
}
