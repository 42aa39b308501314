/*
 * Builds, for each of ten HART device parameters, an array of decorator attributes that tells the
 * data-object framework how that parameter is read over HART, what its default and allowed values
 * are, how it is formatted, validated and labelled, what it depends on and who may see or edit it.
 * Each private static method works alone and shares no state beyond the string field
 * _String_UpDownloadDatasetParameter used in the dataset-affinity entries. Every call allocates a
 * new array and new attribute instances, so no caller can alter another caller's result.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using System;
    using CoDIA.Extension.Frameworks.DataObjects.Framework;
    using CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.DataObjectContainers;
    using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using CoDIA.Extension.Frameworks.DataObjects.Rules;
    using CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using CoDIA.Extension.Frameworks.EDDDataObjects;
    using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    public partial class DatasetParameterContainer : DataObjectContainerBase {
        /// <summary>
        /// Event-category parameter on HART config 1010 whose value is limited to
        /// DiagEventCategory_ENUM16 entries by EDDEnumValidationRule. It shares its layout with the
        /// three other event-category builders here: U16 default 192, STD_LockingState_1
        /// dependency, dataset affinity 3 and user level (1, 2).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_EventCategoryCoilResistance_1_Attrs() {
            // The null is overwritten on the next line, so the method never returns null.
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // Order is the order in which attributes appear in the returned array; keep the same
            // kind of entries in the same place as the sibling builders when editing.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(1010),
                    new ConstantHelpLinkAttribute("HO_EventCategoryCoilResistance_1_1.html"),
                    new ConstantU16DefaultAttribute(192),
                    new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_EventCategoryCoilResistance_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_004", "22586175-5730-9cc5-16d7-d4d5c7d4cef9", "Event category 004", "no description available"),
                    new UserLevelAttribute(1, 2)};
            // Returns the freshly built array; nothing is cached between calls.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the QV value: readable but not writable from the device, a float shown with
        /// the "6.3f" format and a unit resolved at run time through DynamicUnitAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_QvValue_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // Unlike the locked, configurable parameters, this read-only value carries
            // UserLevelValidityAttribute instead of UserLevelAttribute and has no dataset
            // affinity; HO_DeviceID_1 and HO_TvValue_1 follow the same pattern.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(363, true),
                    new ConstantHelpLinkAttribute("HO_QvValue_1_1.html"),
                    new DynamicFloatDefaultAttribute(0F),
                    new ConstantEDDEditDisplayFormatAttribute("6.3f"),
                    new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                    new DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-4038-1808-244d-13fb02c60334", "unit", "UNIT"),
                    new DependencyAttribute(typeof(HO_QvValue_1_GlobalDep), "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "SU_MassFlow_1", "HO_QVSelector_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_UserVolumeOffset_1", "SU_Temperature_1", "TIC_TotUnit_1", "TIC_TotUnit_2", "TIC_TotUnit_3", "SU_VolumeFlow_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "QV", "44468378-8326-c9e0-0212-14ec04021924", "Quaternary variable (QV)", "Value of the QV"),
                    new UserLevelValidityAttribute(1)};
            // The long dependency list ties HO_QvValue_1_GlobalDep to the flow, mass, volume,
            // conductivity and temperature sources, the user factor and offset parameters, the
            // three TIC_TotUnit values and HO_QVSelector_1; adding a new source that QV can show
            // means adding its name here.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the read-only device ID, defaulting to 123456, edited and displayed in hex
        /// ("#x") and checked by U32MinMaxRule with no explicit range given here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_DeviceID_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // No DependencyAttribute is listed, so this parameter is not linked to
            // STD_LockingState_1 the way the writable ones are.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(352),
                    new ConstantHelpLinkAttribute("HO_DeviceID_1_1.html"),
                    new ConstantU32DefaultAttribute(123456U),
                    new ConstantEDDEditFormatAttribute("#x"),
                    new ConstantEDDDisplayFormatAttribute("#x"),
                    new ConstraintAttribute(typeof(U32MinMaxRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "DeviceID", "29745586-718b-404a-656a-4c510cf80908", "Device ID", "The integer returned in bytes 9-11 of Identity Commands. This number is different for every device manufactured with a given device type. The UINT32 representing a 3 byte hex string."),
                    new UserLevelValidityAttribute(1)};
            // The label text describes a three-byte value held in a UInt32;
            // HO_ProgrammedDeviceID_1 below makes that limit explicit with a range.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the HART short tag: an eight-character string whose default "PROMAG  " is six
        /// letters plus two spaces, exactly filling EDDStringSizeAttribute(8).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_Tag_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // The regex allows only uppercase letters, digits, space and the listed punctuation, 0
            // to 8 characters; inside the class ",-." is a range covering comma, hyphen and full
            // stop, so "TAG-01" passes while "tag01" fails on the lowercase letters.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(370),
                    new ConstantHelpLinkAttribute("HO_Tag_1_1.html"),
                    new ConstantStringDefaultAttribute("PROMAG  "),
                    new ConstantStringValidationRegexAttribute("^[A-Z0-9\"^ _!@\\\\#$%&\'()*+,-./;:<=>?\\[\\]]{0,8}$"),
                    new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                    new EDDStringSizeAttribute(8),
                    new DependencyAttribute(typeof(HO_Tag_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "HARTShortTag", "2667787a-9595-3c55-5676-66fd02c60307", "HART short tag", "8 Charakter in packed ASCII"),
                    new UserLevelAttribute(1, 2)};
            // The size, regex length limit and default length must stay equal, or a valid default
            // could fail validation or a validated value exceed the stored size.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the HART message, built like the short tag but with a 32-character size and
        /// regex limit.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_Message_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // The default is padded with trailing spaces; space is in the allowed character class,
            // so the padding validates as long as the total stays within 32 characters.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(356),
                    new ConstantHelpLinkAttribute("HO_Message_1_1.html"),
                    new ConstantStringDefaultAttribute("PROMAG 100                      "),
                    new ConstantStringValidationRegexAttribute("^[A-Z0-9\"^ _!@\\\\#$%&\'()*+,-./;:<=>?\\[\\]]{0,32}$"),
                    new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                    new EDDStringSizeAttribute(32),
                    new DependencyAttribute(typeof(HO_Message_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "HARTMessage", "4446836f-6e78-1e2e-6781-766b7d5c0b24", "HART message", "A 32 Byte Tag"),
                    new UserLevelAttribute(1, 2)};
            // Shares dataset affinity 1 with the short tag and the programmed device ID, while the
            // event categories use 3.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Same event-category layout as the coil-resistance builder, differing only in HART config
        /// 1002, help page and label key.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_EventCategoryElecTempHigh_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(1002),
                    new ConstantHelpLinkAttribute("HO_EventCategoryElecTempHigh_1_1.html"),
                    new ConstantU16DefaultAttribute(192),
                    new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_EventCategoryElecTempHigh_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_832", "335c4327-3718-b7b2-d5dd-abc2f2df96f8", "Event category 832", "no description available"),
                    new UserLevelAttribute(1, 2)};
            // Returns a new array per call like the other builders.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the TV assignment as an unsigned byte on HART config 371 with no default
        /// attribute and no dataset affinity.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_TvAssign_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // The range 0 to 255 is the full byte range, so U8MinMaxRule accepts every value this
            // type can hold; any narrowing would have to change these bounds.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(371),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantRangeAttribute(((byte)(0)), ((byte)(255))),
                    new ConstraintAttribute(typeof(U8MinMaxRule)),
                    new DependencyAttribute(typeof(HO_TvAssign_1_GlobalDep), "STD_LockingState_1"),
                    new RefreshParametersAttribute("HO_TvAssign_1", "HO_TVSelector_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "TVAssign", "53745586-817c-0b54-757e-7b4616090d26", "Assign TV", "DV Code of the DV assigned to the TV"),
                    new UserLevelAttribute(1, 2)};
            // RefreshParametersAttribute names this parameter and HO_TVSelector_1, linking the
            // assignment to the selector that the TV value depends on.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the TV value, built like the QV value on a different HART config (372) with
        /// its own unit identifier and label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_TvValue_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // Its dependency list matches the QV list except that HO_TVSelector_1 stands where the
            // QV list has HO_QVSelector_1, so a change to one list usually belongs in both.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(372, true),
                    new ConstantHelpLinkAttribute("HO_TvValue_1_1.html"),
                    new DynamicFloatDefaultAttribute(0F),
                    new ConstantEDDEditDisplayFormatAttribute("6.3f"),
                    new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                    new DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-403b-1808-244d-13fb02c60334", "unit", "UNIT"),
                    new DependencyAttribute(typeof(HO_TvValue_1_GlobalDep), "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "SU_MassFlow_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_UserVolumeOffset_1", "SU_Temperature_1", "TIC_TotUnit_1", "TIC_TotUnit_2", "TIC_TotUnit_3", "HO_TVSelector_1", "SU_VolumeFlow_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "TV", "4446837b-8326-c9e0-0215-14ec04021924", "Tertiary variable (TV)", "Value of the TV"),
                    new UserLevelValidityAttribute(1)};
            // As with QV, UserLevelValidityAttribute(1) replaces the editable user level because
            // the value cannot be written to the device.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Describes the programmed device ID with default and upper bound 16777215, which is
        /// 0xFFFFFF, the largest value that fits in three bytes.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_ProgrammedDeviceID_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            // Edited and displayed in hex, so the default shows as ffffff; U32MinMaxRule enforces
            // the 0 to 16777215 range given by ConstantRangeAttribute.
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(1008),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU32DefaultAttribute(16777215U),
                    new ConstantRangeAttribute(((uint)(0)), ((uint)(16777215))),
                    new ConstantEDDEditFormatAttribute("#x"),
                    new ConstantEDDDisplayFormatAttribute("#x"),
                    new ConstraintAttribute(typeof(U32MinMaxRule)),
                    new DependencyAttribute(typeof(HO_ProgrammedDeviceID_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                    new UserLevelAttribute(1, 4)};
            // Only this builder uses UserLevelAttribute(1, 4) rather than (1, 2), and it carries
            // no ConstantLabelAttribute.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Event-category builder for HART config 1011, otherwise laid out like the other three.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_EventCategoryCoilSymmetry_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(1011),
                    new ConstantHelpLinkAttribute("HO_EventCategoryCoilSymmetry_1_1.html"),
                    new ConstantU16DefaultAttribute(192),
                    new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_EventCategoryCoilSymmetry_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_937", "3e6d4327-3818-bab5-d9e6-aad6f2dcb304", "Event category 937", "no description available"),
                    new UserLevelAttribute(1, 2)};
            // Returned array holds nine attributes, the same count as each event-category builder.
            return tmpReturnValue;
        }
        
        /// <summary>
        /// Event-category builder for HART config 1004, the last of the four sharing the default
        /// 192 and enum validation.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_EventCategoryFluidTempHigh_1_Attrs() {
            DataObjectDecoratorAttributeBase[] tmpReturnValue = null;
            tmpReturnValue = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(1004),
                    new ConstantHelpLinkAttribute("HO_EventCategoryFluidTempHigh_1_1.html"),
                    new ConstantU16DefaultAttribute(192),
                    new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_EventCategoryFluidTempHigh_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_834", "32546d4e-3037-88f7-dcdd-ec93d7ebbccf", "Event category 834", "no description available"),
                    new UserLevelAttribute(1, 2)};
            // Returns the array; a new event category needs its own builder with a distinct HART
            // config, help link and label key.
            return tmpReturnValue;
        }
    }
}
