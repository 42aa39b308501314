/*
 * Builds, for each device parameter, the list of decorator attributes that sets its default, its
 * allowed values or edit format, its validation constraint, its HART command number, its label and
 * help, and its user level. The parameters are the temperature, volume-flow, corrected-volume and
 * mass unit selectors, plus user-defined mass and corrected-volume-flow texts, factors and
 * offsets. Each unit selector has a dependency whose name list starts with its _Local twin. That
 * twin repeats the same default and enumeration type but has no HART number, dependencies or
 * label. Every call returns a new array of new attribute objects. Dataset members share the
 * class-level _String_UpDownloadDatasetParameter value.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    #region Using Directives

    //CoDIA namespaces
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    #endregion // Using Directives

    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Local twin of the volume-flow unit: an empty help link, a 16-bit default of 1353, a
        /// value set taken dynamically from VolumeFlow_ENUM16, and a check by
        /// EDDEnumValidationRule. It has no HART command number, dependency, label or user level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_VolumeFlow_1_Local_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new ConstantHelpLinkAttribute(@""),

                new ConstantU16DefaultAttribute(1353),

                new DynamicEDDEnumeratedListAttribute((typeof(VolumeFlow_ENUM16))),

                new ConstraintAttribute((typeof(EDDEnumValidationRule)))
            };
        }

        /// <summary>
        /// Temperature-unit selector. Its default 1001 and Temperature_ENUM16 set match
        /// SU_Temperature_1_Local_Attrs, so both start from the same code. Here the enumeration is
        /// attached as a constant list, while the local twin uses a dynamic list of the same enum.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_Temperature_1_Attrs ()
        {
            // SU_Temperature_1_GlobalDep watches STD_LockingState_1. The offline dependency list
            // is the whole refresh list (27 names) plus SU_Temperature_1_Local and 11 selector or
            // destination parameters. The two lists are kept in step by hand, so a name added to
            // the refresh list normally belongs in the offline list too. Affinity 3 places the
            // parameter in the upload/download dataset.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(435),

                new ConstantHelpLinkAttribute(@"SU_Temperature_1_1.html"),

                new ConstantU16DefaultAttribute(1001),
                new ConstantEDDEnumeratedListAttribute(typeof(Temperature_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SU_Temperature_1_GlobalDep), new string[] {"STD_LockingState_1"}),
                new RefreshParametersAttribute(new string[] {"MID_MediumTemperatureMax_1", "PFS_FrequencyMinValue_1", "DISP_Value03_100Percent_1", "MID_ElectronicsTemperature_1", "DISP_Value01_100Percent_1", "HO_QvValue_1", "SPV_TemperaturePointerMax_1", "PFS_StateSwitchOnValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "MID_ElecTempMax_1", "SPV_TemperaturePointerMin_1", "DISP_Value01_0Percent_1", "PFS_FrequencyMaxValue_1", "HI_DeviceVariableInput_1", "HO_TvValue_1", "MID_MediumTemperature_1", "MID_MediumTemperatureMin_1", "CO_Input04mA_1", "PFS_StateSwitchOffValue_1", "CO_Input20mA_1", "HO_PvValue_1", "MID_ElecTempMin_1", "FLOW_SimulationValue_1", "FLOW_Out5Value_1", "MID_InputTemperature_1", "SPV_TemperaturPointerAverage_1"}),
                new DependencyAttribute(typeof(SU_Temperature_1_OfflineUnitDep), new string[] {"SU_Temperature_1_Local", "MID_MediumTemperatureMax_1", "PFS_FrequencyMinValue_1", "DISP_Value03_100Percent_1", "HO_QvValue_1", "SPV_TemperaturePointerMax_1", "PFS_StateSwitchOnValue_1", "MID_ElecTempMax_1", "SPV_TemperaturePointerMin_1", "DISP_Value01_0Percent_1", "HO_TvValue_1", "MID_MediumTemperature_1", "MID_MediumTemperatureMin_1", "DISP_Value01_100Percent_1", "HO_PvValue_1", "CO_Input20mA_1", "MID_ElecTempMin_1", "PFS_FrequencyMaxValue_1", "FLOW_SimulationValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "CO_Input04mA_1", "MID_InputTemperature_1", "MID_ElectronicsTemperature_1", "SPV_TemperaturPointerAverage_1", "HI_DeviceVariableInput_1", "FLOW_Out5Value_1", "PFS_StateSwitchOffValue_1", "PFS_FrequencyInputSelector_1", "DISP_InputSelector03_1", "HO_QVSelector_1", "PFS_LimitCheckSelector_1", "DISP_InputSelector01_1", "HO_TVSelector_1", "HO_PVSelector_1", "CO_InputSelector_1", "FLOW_SimulationSelector_1", "HO_SVSelector_1", "HI_DestinationDeviceVariable_1"}),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),

                new ConstantLabelAttribute(@"DeviceModelResources", @"TemperatureUnit", @"cbefebfa-f5cb-343b-6782-7369855c8a95", @"Temperature unit", @"no description available"),
                new ConstantHelpAttribute(@"DeviceModelResources", @"TemperatureUnit_TT", @"bbe002fa-c5d8-7faa-6496-7079697c7aa5", @"Select temperature unit", @"no description available"),

                new UserLevelAttribute((short)1, (short)2)
            };
        }

        /// <summary>
        /// Local twin of the temperature unit. It has the same default 1001 and Temperature_ENUM16
        /// values as SU_Temperature_1_Attrs, but a dynamic list and no HART number, dependencies,
        /// refresh list, labels or user level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_Temperature_1_Local_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new ConstantHelpLinkAttribute(@""),

                new ConstantU16DefaultAttribute(1001),

                new DynamicEDDEnumeratedListAttribute((typeof(Temperature_ENUM16))),

                new ConstraintAttribute((typeof(EDDEnumValidationRule)))
            };
        }

        /// <summary>
        /// User text for volume flow per minute, read and written on the device as given by
        /// DeviceReadableWritableAttribute(true, false), and marked not printable. The regex
        /// ^.{0,14}$ accepts 0 to 14 characters other than a newline, which agrees with
        /// EDDStringSizeAttribute(14). The default "User vol./min" has 13 characters and passes,
        /// while a 15-character text fails StringRegexValidationMatchRule.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserVolumeFlowPerMinuteText_1_Attrs ()
        {
            // This parameter has no dataset affinity and uses UserLevelValidityAttribute with 5,
            // where the dataset unit selectors here use UserLevelAttribute with 1 and 2.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),

                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(460),
                new ConstantHelpLinkAttribute(@""),

                new ConstantStringDefaultAttribute(@"User vol./min"),
                new ConstantStringValidationRegexAttribute(@"^.{0,14}$"),
                new ConstraintAttribute((typeof(StringRegexValidationMatchRule))),

                new EDDStringSizeAttribute(14),
                new UserLevelValidityAttribute((short)5)
            };
        }

        /// <summary>
        /// Per-minute offset for user corrected volume flow, edited in the printf-style 6.4f
        /// format, so 1.5 appears as 1.5000. FloatMinMaxRule is given 0.00001 as its argument. It
        /// sets no default and no range, unlike the per-second factor, which defaults to 1, and the
        /// mass offset, which has an explicit range.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerMinuteOff_1_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),

                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(479),
                new ConstantHelpLinkAttribute(@""),

                new ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new ConstraintAttribute((typeof(FloatMinMaxRule)), (0.00001f)),

                new UserLevelValidityAttribute((short)5)
            };
        }

        /// <summary>
        /// Corrected-volume unit selector, with default 1573 from StdVolume_ENUM16 as a dynamic
        /// list, the same pair used by SU_CorrVolume_1_Local_Attrs. Its global dependency watches
        /// STD_LockingState_1 and SU_UserCorrVolumeText_1. The offline dependency receives the
        /// local twin, PFS_PulseValue_1 (also the only refreshed name), the user corrected-volume
        /// factor and offset, and PFS_PulseInputSelector_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_CorrVolume_1_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(469),

                new ConstantHelpLinkAttribute(@"SU_CorrVolume_1_1.html"),

                new ConstantU16DefaultAttribute(1573),
                new DynamicEDDEnumeratedListAttribute(typeof(StdVolume_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SU_CorrVolume_1_GlobalDep), new string[] {"STD_LockingState_1", "SU_UserCorrVolumeText_1"}),
                new RefreshParametersAttribute(new string[] {"PFS_PulseValue_1"}),
                new DependencyAttribute(typeof(SU_CorrVolume_1_OfflineUnitDep), new string[] {"SU_CorrVolume_1_Local", "PFS_PulseValue_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "PFS_PulseInputSelector_1"}),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),

                new ConstantLabelAttribute(@"DeviceModelResources", @"CorrVolumeUnit", @"aff0f2fa-5e85-1856-7476-637881618090", @"Corrected volume unit", @"no description available"),
                new ConstantHelpAttribute(@"DeviceModelResources", @"CorrectedVolumeUnit_TT", @"baf3fac8-d4cb-afd7-b7e9-c77d5e6966a3", @"Select corrected volume unit", @"no description available"),

                new UserLevelAttribute((short)1, (short)2)
            };
        }

        /// <summary>
        /// Local twin of the corrected-volume unit: default 1573 and StdVolume_ENUM16 as in
        /// SU_CorrVolume_1_Attrs, with only the enumeration check.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_CorrVolume_1_Local_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new ConstantHelpLinkAttribute(@""),

                new ConstantU16DefaultAttribute(1573),

                new DynamicEDDEnumeratedListAttribute((typeof(StdVolume_ENUM16))),

                new ConstraintAttribute((typeof(EDDEnumValidationRule)))
            };
        }

        /// <summary>
        /// Same 14-character limit and device read/write settings as the per-minute volume-flow
        /// text. The default "UserCrVol./h" has 12 characters, so it passes the regex.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerHourText_1_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),

                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(480),
                new ConstantHelpLinkAttribute(@""),

                new ConstantStringDefaultAttribute(@"UserCrVol./h"),
                new ConstantStringValidationRegexAttribute(@"^.{0,14}$"),
                new ConstraintAttribute((typeof(StringRegexValidationMatchRule))),

                new EDDStringSizeAttribute(14),
                new UserLevelValidityAttribute((short)5)
            };
        }

        /// <summary>
        /// User mass text is limited to 10 characters by both the regex and EDDStringSizeAttribute,
        /// and the default "User mass" has 9. Unlike the non-printable user texts, it belongs to
        /// the upload/download dataset, carries a label and depends on STD_LockingState_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserMassText_1_Attrs ()
        {
            // A change refreshes SU_Mass_1, SU_MassFlow_1 and the value, factor and offset for
            // mass flow per second, minute, hour and day: 2 + 4×3 = 14 names. SU_Mass_1_Attrs in
            // turn lists this text in its global dependency.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(436),

                new ConstantHelpLinkAttribute(@"SU_UserMassText_1_1.html"),

                new ConstantStringDefaultAttribute(@"User mass"),
                new ConstantStringValidationRegexAttribute(@"^.{0,10}$"),
                new ConstraintAttribute((typeof(StringRegexValidationMatchRule))),

                new EDDStringSizeAttribute(10),
                new DependencyAttribute(typeof(SU_UserMassText_1_GlobalDep), new string[] {"STD_LockingState_1"}),
                new RefreshParametersAttribute(new string[] {"SU_Mass_1", "SU_MassFlow_1", "SU_UserMassFlowPerDay_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHour_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinute_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecond_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1"}),
                
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),

                new ConstantLabelAttribute(@"DeviceModelResources", @"UserMassText", @"acce0214-a185-0646-5789-766e624478a5", @"User mass text", @"Parameter that indicates the user specific unit"),

                new UserLevelAttribute((short)1, (short)2)
            };
        }

        /// <summary>
        /// Mass offset range is -3.4e38 to 3.4e38, just inside float.MaxValue (about 3.4028e38). It
        /// uses the 6.4f edit format and FloatMinMaxRule with 0.00001, and it refreshes the same 14
        /// mass names as SU_UserMassText_1_Attrs.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserMassOffset_1_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(438),

                new ConstantHelpLinkAttribute(@"SU_UserMassOffset_1_1.html"),
                new ConstantRangeAttribute(-3.4e+038f, 3.4e+038f),
                new ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new ConstraintAttribute((typeof(FloatMinMaxRule)), (0.00001f)),
                new DependencyAttribute(typeof(SU_UserMassOffset_1_GlobalDep), new string[] {"STD_LockingState_1"}),
                new RefreshParametersAttribute(new string[] {"SU_Mass_1", "SU_MassFlow_1", "SU_UserMassFlowPerDay_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHour_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinute_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecond_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1"}),
                
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),

                new ConstantLabelAttribute(@"DeviceModelResources", @"UserMassOffset", @"cbd7d9f3-07fe-aeba-3375-666f7a555293", @"User mass offset", @"This is the conversion offset the user must enter to have the mass values converted in the device used baseunit. Thus the unit of this parameter is the baseunit used by the device for that unit list"),

                new UserLevelAttribute((short)1, (short)2)
            };
        }

        /// <summary>
        /// Per-second corrected-volume-flow factor with a float default of 1, shown as 1.0000 under
        /// the 6.4f format. Like the other device read/write user parameters here, it has no
        /// dataset affinity, is not printable and has user-level validity 5.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerSecondFact_1_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),

                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(475),
                new ConstantHelpLinkAttribute(@""),

                new ConstantFloatDefaultAttribute(1),
                new ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new ConstraintAttribute((typeof(FloatMinMaxRule)), (0.00001f)),

                new UserLevelValidityAttribute((short)5)
            };
        }

        /// <summary>
        /// Mass unit selector with default 1088 from Mass_ENUM16 as a dynamic list. It follows the
        /// corrected-volume pattern: a global dependency on STD_LockingState_1 and
        /// SU_UserMassText_1, a refresh of PFS_PulseValue_1, and an offline dependency given
        /// SU_Mass_1_Local, the pulse value, the user mass factor and offset, and
        /// PFS_PulseInputSelector_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SU_Mass_1_Attrs ()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(453),

                new ConstantHelpLinkAttribute(@"SU_Mass_1_1.html"),

                new ConstantU16DefaultAttribute(1088),
                new DynamicEDDEnumeratedListAttribute(typeof(Mass_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(SU_Mass_1_GlobalDep), new string[] {"STD_LockingState_1", "SU_UserMassText_1"}),
                new RefreshParametersAttribute(new string[] {"PFS_PulseValue_1"}),
                new DependencyAttribute(typeof(SU_Mass_1_OfflineUnitDep), new string[] {"SU_Mass_1_Local", "PFS_PulseValue_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "PFS_PulseInputSelector_1"}),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),

                new ConstantLabelAttribute(@"DeviceModelResources", @"MassUnit", @"3276979a-8294-3e5b-020e-fe0a16f4d41e", @"Mass unit", @"no description available"),
                new ConstantHelpAttribute(@"DeviceModelResources", @"MassUnit_TT", @"428ca187-8e83-4b50-4476-110a02c6030c", @"Select mass unit", @"no description available"),

                new UserLevelAttribute((short)1, (short)2)
            };
        }
    }
}
