/*
 * Builds the decorator attribute lists for a group of float, string and enumerated data objects on
 * the DatasetParameter dataset, one private static method per object. Each method returns a new
 * array that combines a HART communication number with help, display, default, range, unit,
 * constraint, dependency, label and user-level settings. The methods share no state and can be
 * called in any order, and each call allocates its own array. Dependencies name other data objects
 * only by string, such as STD_LockingState_1, so the compiler does not check those names.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using System;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    

    /// <summary>
    /// The collection of data objects that exist on dataset DatasetParameter.
    /// </summary>
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// The constant default of 1 lies inside the constant range 0 to 10000. The dependency
        /// names MID_ConductivityAvailable_1, whose attributes are built further down in this
        /// class, alongside STD_LockingState_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ConductivityCalFactor_1_Attrs()
{
 // A new array is allocated on every call, so changing an element of one returned array does not
 // affect later callers. With the "6.4f" edit format, the default 1 is shown as "1.0000".
 return new DataObjectDecoratorAttributeBase[] {
 new CommunicationConfigHARTAttribute(842),
 new NotVisibleAttribute(),
 new ConstantHelpLinkAttribute("MID_ConductivityCalFactor_1_1.html"),
 new ConstantFloatDefaultAttribute((float)1),
 new ConstantRangeAttribute((float)0, (float)10000),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DependencyAttribute(typeof(MID_ConductivityCalFactor_1_GlobalDep), "MID_ConductivityAvailable_1","STD_LockingState_1"),
 new ConstantLabelAttribute("DeviceModelResources", "ConductivityCalibrationFactor", "f6474072-7178-f00f-3616-1a366e5241e2", "Conductivity calibration factor", "calibration factor for the conductivity measurement."),
 new UserLevelAttribute(1, 3)
};
}

/// <summary>
/// This string object has no default, range or label, and is the only one here that uses a regex
/// constraint instead of FloatMinMaxRule.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_CorrVolumeFlowAssignable_1_Attrs()
{
 // The regex "^.{0,126}$" accepts 0 to 126 characters, so a 127-character string fails
 // StringRegexValidationMatchRule. The regex limit and the EDDStringSizeAttribute value of 126
 // must be changed together.
 return new DataObjectDecoratorAttributeBase[] {
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(838),
 new ConstantHelpLinkAttribute(""),
 new ConstantStringValidationRegexAttribute("^.{0,126}$"),
 new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
 new EDDStringSizeAttribute(126),
 new DependencyAttribute(typeof(MID_CorrVolumeFlowAssignable_1_GlobalDep), "STD_LockingState_1"),
 new UserLevelAttribute(4)
};
}

/// <summary>
/// This read-only-style float has no default, range or dependency. Its unit is the fixed kg/s
/// entry, not a dynamic unit.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_RawMassFlow_1_Attrs()
{
 // DeviceReadableWritableAttribute receives true and false here, the same arguments as the other
 // raw and coating values in this class. Visibility is controlled by UserLevelValidityAttribute
 // rather than by UserLevelAttribute.
 return new DataObjectDecoratorAttributeBase[] {
 new DeviceReadableWritableAttribute(true, false),
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(840),
 new ConstantHelpLinkAttribute(""),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstantUnitAttribute("DeviceModelResources", "kiloGram_per_Second_kg/s", "348e9aad-7f45-2a41-6942-720eeff61732", "kg/s", "UNIT"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_RawMassFlow", "31117103-11ea-7299-8eef-d0bbe0c8ebd9", "RawMassFlow", "The Raw, not further processed massflow (including all sensor corrections and so on)"),
 new UserLevelValidityAttribute(4)
};
}

/// <summary>
/// This float is the only one in this class marked NotPersistentAttribute.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_GainLowDifference_1_Attrs()
{
 // The upper range bound of 3E+38 stays just below the float maximum of about 3.4E+38, so the cast
 // keeps a finite value. The default of 1 lies well inside the range of 0 to 3E+38.
 return new DataObjectDecoratorAttributeBase[] {
 new NotPersistentAttribute(),
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(811),
 new ConstantHelpLinkAttribute(""),
 new ConstantFloatDefaultAttribute((float)1),
 new ConstantRangeAttribute((float)0, (float)3E+38),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DependencyAttribute(typeof(MID_GainLowDifference_1_GlobalDep), "STD_LockingState_1"),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Gain low diff.", "2f3e136c-7664-cdea-2856-1deaafc28cfd", "Gain low diff.", "no description available"),
 new UserLevelAttribute(4)
};
}

/// <summary>
/// This has the same attribute layout as MID_RawMassFlow_1 but with the Ohm unit and a different
/// HART number.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_ConductivityRm_1_Attrs()
{
 return new DataObjectDecoratorAttributeBase[] {
 new DeviceReadableWritableAttribute(true, false),
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(862),
 new ConstantHelpLinkAttribute(""),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "579894aa-9966-3835-3363-5c6d740b0733", "Ohm", "UNIT"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Conductivity Rm", "2f666573-517d-07d4-fd31-9f9eeed1f3fc", "Conductivity Rm", "Testpoint for conductivity analysis function"),
 new UserLevelValidityAttribute(4)
};
}

/// <summary>
/// The default of 0.12 lies inside the constant range of 0 to 1. With "6.4f" it displays as
/// "0.1200".
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_CoatingPEmpty_1_Attrs()
{
 // This DependencyAttribute names only its rule type and lists no other data objects.
 return new DataObjectDecoratorAttributeBase[] {
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(1022),
 new ConstantHelpLinkAttribute(""),
 new ConstantFloatDefaultAttribute((float).12),
 new ConstantRangeAttribute((float)0, (float)1),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DependencyAttribute(typeof(MID_CoatingPEmpty_1_GlobalDep)),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingPEmpty", "27171b48-777b-2e9f-8ade-79e3cef4db0e", "CoatingPEmpty", "no description available"),
 new UserLevelAttribute(4)
};
}

/// <summary>
/// Default, range and unit are dynamic here, while most objects in this class use constant versions
/// of these attributes. The user level of 5 is the highest in this class.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_DemoModeConductivity_1_Attrs()
{
 // The dynamic range spans -3E+38 to 3E+38, both finite float values. The default of 500 lies
 // inside that range.
 return new DataObjectDecoratorAttributeBase[] {
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(877),
 new ConstantHelpLinkAttribute(""),
 new DynamicFloatDefaultAttribute((float)500),
 new DynamicRangeAttribute((float)-3E+38, (float)3E+38),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DynamicUnitAttribute("DeviceModelResources", "_unit", "72b7aeca-a9a1-7073-8b6d-3e5a7d477ca1", "unit", "UNIT"),
 new DependencyAttribute(typeof(MID_DemoModeConductivity_1_GlobalDep), "SU_Conductivity_1","STD_LockingState_1"),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DemoModeConductivity", "718aa4e1-fa3d-2616-2239-0e3d55601946", "DemoModeConductivity", "Conductivity value which is simulated in demo mode."),
 new UserLevelAttribute(5)
};
}

/// <summary>
/// The default of 0 and the unit are dynamic, and no range attribute is given.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_RawCorrVolumeFlow_1_Attrs()
{
 // The dependency lists SU_CorrVolumeFlow_1 and eight user factor and offset objects, one factor
 // and one offset for each of day, hour, minute and second. That makes nine names in total, and
 // all of them are matched only as strings.
 return new DataObjectDecoratorAttributeBase[] {
 new DeviceReadableWritableAttribute(true, false),
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(841),
 new ConstantHelpLinkAttribute(""),
 new DynamicFloatDefaultAttribute((float)0),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DynamicUnitAttribute("DeviceModelResources", "_unit", "7ba791c2-8f90-423a-45a5-7e726d253054", "unit", "UNIT"),
 new DependencyAttribute(typeof(MID_RawCorrVolumeFlow_1_GlobalDep), "SU_CorrVolumeFlow_1","SU_UserCorrVolumeFlowPerDayFact_1","SU_UserCorrVolumeFlowPerDayOff_1","SU_UserCorrVolumeFlowPerHourFact_1","SU_UserCorrVolumeFlowPerHourOff_1","SU_UserCorrVolumeFlowPerMinuteFact_1","SU_UserCorrVolumeFlowPerMinuteOff_1","SU_UserCorrVolumeFlowPerSecondFact_1","SU_UserCorrVolumeFlowPerSecondOff_1"),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_RawCorrVolumeFlow", "38256878-884b-10d3-3269-39032a073201", "RawCorrVolumeFlow", "no description available"),
 new UserLevelValidityAttribute(4)
};
}

/// <summary>
/// No default is given, and the range spans almost the whole finite float scale in either sign. The
/// unit is volts.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_OffsetHighElectrode2_1_Attrs()
{
 // Like the other float objects here, it uses FloatMinMaxRule with 0.00001 as the extra constraint
 // argument.
 return new DataObjectDecoratorAttributeBase[] {
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(822),
 new ConstantHelpLinkAttribute(""),
 new ConstantRangeAttribute((float)-3E+38, (float)3E+38),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "ad89937b-8c79-2e4a-747f-6862485a4966", "V", "UNIT"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DependencyAttribute(typeof(MID_OffsetHighElectrode2_1_GlobalDep), "STD_LockingState_1"),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Offs. high E2", "eb23605f-5c26-c61a-2666-0bea20d9cdd6", "Offs. high E2", "no description available"),
 new UserLevelAttribute(4)
};
}

/// <summary>
/// No label attribute is added here, unlike most objects in this class. The "6.1f" format shows
/// 12.5 as "  12.5", padded to width 6.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_ChargePumpVoltage_1_Attrs()
{
 // The constant range is 0 to 55 V, and no default is given.
 return new DataObjectDecoratorAttributeBase[] {
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(1016),
 new ConstantHelpLinkAttribute(""),
 new ConstantRangeAttribute((float)0, (float)55),
 new ConstantEDDEditDisplayFormatAttribute("6.1f"),
 new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "638f9b8c-8f80-3f37-6969-65297453090f", "V", "UNIT"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DependencyAttribute(typeof(MID_ChargePumpVoltage_1_GlobalDep)),
 new UserLevelAttribute(4)
};
}

/// <summary>
/// This enumerated object is named by MID_ConductivityCalFactor_1's dependency, so renaming it
/// would break that string reference.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_ConductivityAvailable_1_Attrs()
{
 // The default is given as the raw UInt16 32979 rather than as a NoYes_ENUM16 member. It therefore
 // has to stay in step with the values of that enumeration type. UserLevelAttribute receives 3 and
 // 4.
 return new DataObjectDecoratorAttributeBase[] {
 new CommunicationConfigHARTAttribute(775),
 new ConstantHelpLinkAttribute(""),
 new ConstantU16DefaultAttribute((UInt16)32979),
 new ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16)),
 new ConstraintAttribute(typeof(EDDEnumValidationRule)),
 new DependencyAttribute(typeof(MID_ConductivityAvailable_1_GlobalDep), "STD_LockingState_1"),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Conductivity measurement possible", "c40b0ce3-ebdf-588c-9ec8-5087c0bf7ebd", "Conductivity measurement possible", "describes if conductivity measurement is possible with this sensor"),
 new UserLevelAttribute(3, 4)
};
}

/// <summary>
/// This is the only method in this class that adds both a ConstantHelpAttribute and a
/// DatasetAffinityAttribute. Its help link names an actual page, as MID_ConductivityCalFactor_1
/// does.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_ECCRepetitionTime_1_Attrs()
{
 // The default of 0.5 equals the lower range bound, so the range of 0.5 to 168 h starts at the
 // default. Affinity uses the number 3 with the class member _String_UpDownloadDatasetParameter.
 // The dependency adds STD_SWOptionActiveOverview_1 to the locking state.
 return new DataObjectDecoratorAttributeBase[] {
 new CommunicationConfigHARTAttribute(780),
 new NotVisibleAttribute(),
 new ConstantHelpLinkAttribute("MID_ECCRepetitionTime_1_1.html"),
 new ConstantFloatDefaultAttribute((float).5),
 new ConstantRangeAttribute((float).5, (float)168),
 new ConstantEDDEditDisplayFormatAttribute("6.1f"),
 new ConstantUnitAttribute("DeviceModelResources", "Hour_h", "628b9f9f-8f82-1f3f-6f6b-400b54631424", "h", "UNIT"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new DependencyAttribute(typeof(MID_ECCRepetitionTime_1_GlobalDep), "STD_LockingState_1","STD_SWOptionActiveOverview_1"),
 new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
 new ConstantLabelAttribute("DeviceModelResources", "ECCCleaningCycle", "8dccf901-f704-a69d-b7d0-c19c83ac4e72", "ECC cleaning cycle", "Time for the repetition of ECC-Event (Electrode Cleaning Circuitry)"),
 new ConstantHelpAttribute("DeviceModelResources", "ECCCleaningCycle_TT", "98ee08fc-fdeb-8da6-b2e4-a377b99fabbb", "Enter the pause duration between electrode cleaning cycles", "Time for the repetition of ECC-Event (Electrode Cleaning Circuitry)"),
 new UserLevelAttribute(1, 2)
};
}

/// <summary>
/// This object has no default, range, unit or dependency. It has only access flags, the display
/// format, FloatMinMaxRule, a label and a validity level.
/// </summary>
private static DataObjectDecoratorAttributeBase[] MID_CoatingFlowDeviation_1_Attrs()
{
 // Its HART number of 1028 is the highest in this class, and none of the HART numbers here repeat.
 return new DataObjectDecoratorAttributeBase[] {
 new DeviceReadableWritableAttribute(true, false),
 new NotPrintableAttribute(),
 new CommunicationConfigHARTAttribute(1028),
 new ConstantHelpLinkAttribute(""),
 new ConstantEDDEditDisplayFormatAttribute("6.4f"),
 new ConstraintAttribute(typeof(FloatMinMaxRule), (float).00001),
 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingFlowDeviation", "6c68d7d0-fd39-152c-f75a-0b50244a483a", "CoatingFlowDeviation", "no description available"),
 new UserLevelValidityAttribute(4)
};
}
    }
}
