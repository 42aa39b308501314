/*
 * Declares, for six device parameters, the metadata that governs how each is read, written, shown,
 * validated and linked to other parameters over HART. Each parameter has a private static factory
 * that returns a new array of decorator attributes. Each array bundles a HART command number, a
 * help link, a typed default, an enumeration type or a string size with a regex, a validation rule
 * type, a localized label and a user-level setting, plus dependency or refresh links where
 * present. The factories share no state, so they can be called in any order. Parameters refer to
 * one another only through name strings such as STD_LockingState_1, so renaming a parameter means
 * updating every matching literal.
 */
using System;

using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.RuleSets.HART;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.BasicParameter;
using CoDIA.Extension.Frameworks.DataObjects.Parameter.Enumerations;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Parameter;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.DataTypes.BitEnumerated;
using CoDIA.Extension.DataTypes.Enumerated;



namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {

        #region Attribute functions

        #region STD_SWOptionActiveOverview_1

        /// <summary>
        /// Builds the attributes of an unsigned 32-bit bit-enumerated parameter whose default 0u
        /// has no bit set. The bit-enumerated list type SWOptionEnabledOverview_BIT_ENUM32 is
        /// paired with EDDBitEnumValidationRule, just as the 16-bit parameters below pair an
        /// enumeration with EDDEnumValidationRule; keep the default's width and the rule kind in
        /// step with the list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_SWOptionActiveOverview_1_Attrs()
        {
            // Its dependency is keyed to LocalUserLevel alone, and it uses
            // UserLevelValidityAttribute like STD_UserLevel_1, the only other parameter here
            // marked readable but not writable by default; the remaining four parameters use
            // UserLevelAttribute instead. Its enumeration list is dynamic, unlike the constant
            // lists of the plain enumerations.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false), // by default not writable
                new CommunicationConfigHARTAttribute(122), // Command-No (write)
                new ConstantHelpLinkAttribute("STD_SWOptionActiveOverview_1_1.html"),
                new ConstantU32DefaultAttribute(0u),
                new DynamicEDDBitEnumeratedListAttribute(typeof(SWOptionEnabledOverview_BIT_ENUM32)),
                new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                new DependencyAttribute(typeof(STD_SWOptionActiveOverview_1_GlobalDep), "LocalUserLevel"),
                new ConstantLabelAttribute("DeviceModelResources","SWOptionActiveOverview","19043b43-6b55-2525-1706-c4a1cbe3e616","Software option overview","This parameters shows all software options which are activated either by customer ordering or by service access. Keep in mind that not all options should be automatically enabled by serice code. This must be configured for each device in the read function of the firmware."),
                new UserLevelValidityAttribute(1)
            };
        }

        #endregion

        #region STD_DeleteCustomizedData_1

        /// <summary>
        /// Builds the attributes of a hidden trigger parameter: it carries NotVisibleAttribute,
        /// holds a 16-bit NoYes_ENUM16 value checked by EDDEnumValidationRule, and starts from the
        /// constant default 32979.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_DeleteCustomizedData_1_Attrs()
        {
            // STD_CustomizedData_1 is named twice: once among the dependency's parameters together
            // with STD_LockingState_1, and once as the only entry of the refresh list, which here
            // gets no leading number, unlike the one in STD_ResetLevel_1. ConstantLabelAttribute
            // carries a resource set name, a key, an identifier string and two texts; here, as in
            // some other entries, the second text is German.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(100), // Command-No (write)
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(32979),
                new ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(STD_DeleteCustomizedData_1_GlobalDep), "STD_CustomizedData_1", "STD_LockingState_1"),
                new RefreshParametersAttribute("STD_CustomizedData_1"),
                new ConstantLabelAttribute("DeviceModelResources","ResetOrderedConfiguration","ed466484-7469-023c-2058-98c2e79fe6c3","Reset ordered configuration","Triggerzelle, die das Rücksetzen der im Kundenauftrag voreingestellten Parameter startet."),
                new UserLevelAttribute(3)
            };
        }

        #endregion

        #region STD_UserLevel_1

        /// <summary>
        /// Builds the attributes of the access-status parameter. Its label text says the device
        /// answers a read with the value of one of two channel-specific user-level parameters, so
        /// the value seen through this parameter depends on the channel used for the read. No
        /// dependency attribute is attached here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_UserLevel_1_Attrs()
        {
            // The 16-bit default 32959 is paired with UserLevel_ENUM16 through a constant
            // enumeration list and checked by EDDEnumValidationRule, the same pattern as
            // STD_DeleteCustomizedData_1.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false), // by default not writable
                new CommunicationConfigHARTAttribute(92), // Command-No (write)
                new ConstantHelpLinkAttribute("STD_UserLevel_1_1.html"),
                new ConstantU16DefaultAttribute(32959),
                new ConstantEDDEnumeratedListAttribute(typeof(UserLevel_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new ConstantLabelAttribute("DeviceModelResources","AccessStatusTooling","d0ede4f5-cdf1-7fb7-b185-667d5b7c5198","Access status tooling","Status Verriegelung Feldbus-/CDI-Kanal. Dieser Parameter wird im Gerät so realisiert, dass bei einem Lesezugriff abhängig vom Kanal (FB/CDI) entweder der Wert des Parameters STD_CDIUserLevel oder der des Parameters STD_FBusUserLevel zurückgegeben wird!"),
                new UserLevelValidityAttribute(1)
            };
        }

        #endregion

        #region STD_ResetLevel_1

        /// <summary>
        /// Builds the attributes of the reset-level selector. It is the only parameter here with
        /// NotPersistentAttribute, its enumeration list is dynamic, and its dependency names both
        /// LocalUserLevel and STD_LockingState_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_ResetLevel_1_Attrs()
        {
            // RefreshParametersAttribute first takes the number 2000 and then a long list of
            // parameter names across many groups such as STD_, DISP_, HBM_, TIC_, FLOW_ and
            // CDIIP_. The list includes STD_ResetLevel_1 itself, STD_UserLevel_1 and
            // STD_DeleteCustomizedData_1, and names such as HBM_BurstControl and TIC_Control
            // appear as _1, _2 and _3 triplets. A parameter whose value a reset can change is only
            // in this list if it is added by its exact name. UserLevelAttribute here takes two
            // numbers, 1 and 2.
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPersistentAttribute(),
                new CommunicationConfigHARTAttribute(98), // Command-No (write)
                new ConstantHelpLinkAttribute("STD_ResetLevel_1_1.html"),
                new ConstantU16DefaultAttribute(32823),
                new DynamicEDDEnumeratedListAttribute(typeof(ResetLevel_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(STD_ResetLevel_1_GlobalDep), "LocalUserLevel", "STD_LockingState_1"),
                new RefreshParametersAttribute(2000,"STD_CustomizedData_1","STD_FactoryDataValid_1","DISP_UserLevel_1","PFS_FrequencyMinFrequency_1","HBM_BurstDeviceVariableCode3_1","HBM_BurstDeviceVariableCode3_2","HBM_BurstDeviceVariableCode3_3","CO_MeasuringMode_1","TIC_FailsafeMode_1","TIC_FailsafeMode_2","TIC_FailsafeMode_3","MID_SystemFilterMode_1","DISP_InputSelector03_1","FLOW_Out2Scale_1","FLOW_LowFlowLimit_1","HO_TVSelector_1","PFS_StateMode_1","DISP_MainMeasFormat_1","HBM_BurstDeviceVariableCode2_1","HBM_BurstDeviceVariableCode2_2","HBM_BurstDeviceVariableCode2_3","SPV_EventClassIncompHWConfiguration_1","MID_ECCRepetitionTime_1","TIC_LimitHysteresis_1","TIC_LimitHysteresis_2","TIC_LimitHysteresis_3","CDIIP_PTPClockAccuracy_1","FLOW_Out5Offset_1","HI_FailsafeMode_1","DISP_BackupStatus_1","PFS_FrequencyFailsafeMode_1","FLOW_InstallationDirection_1","CDIIP_MACAddress_1","MID_ECCRecoveryTime_1","HO_DateCode_1","SU_UserMassText_1","CDIIP_WebserverLanguage_1","FLOW_MeasVarMonitoringSelector_1","PFS_PulseFailsafeMode_1","MID_ECCOffOn_1","SPV_Diag834_SevStatusClass_1","PFS_StateSwitchOffDelay_1","PFS_FrequencyMinValue_1","PFS_FrequencyInputSelector_1","HBM_BurstTriggerLevel_1","HBM_BurstTriggerLevel_2","HBM_BurstTriggerLevel_3","SPV_EventClassRangeFrequencyOut_1","HO_BurstCmd_1","CDIIP_PTPSyncValue_1","CDIIP_CalibrationStartStop_1","DISP_PrivateCode_1","DISP_DecimalPlaces03_1","FLOW_PressureShockSuppression_1","STD_UDLOperationCode_1","DISP_Contrast_1","DISP_Value03_100Percent_1","CO_PowerOnMode_1","SPV_FilterOptions_1","SU_CorrVolumeFlow_1","FLOW_ReferenceDensity_1","DISP_InputSelector01_1","FLOW_In3DampingTime_1","HO_QvAssign_1","PFS_StateFailsafeMode_1","DISP_InputSelector02_1","HBM_BurstDeviceVariableCode5_1","HBM_BurstDeviceVariableCode5_2","HBM_BurstDeviceVariableCode5_3","HO_EventCategoryCoilResistance_1","MID_SystemFilterCIPDepth_1","HBM_BurstControl_1","HBM_BurstControl_2","HBM_BurstControl_3","PFS_LimitCheckSelector_1","MID_EPDThreshold_1","FLOW_LowFlowHysteresis_1","TIC_HiLimit_1","TIC_HiLimit_2","TIC_HiLimit_3","SPV_Diag832_SevStatusClass_1","DISP_Language_1","DISP_Value01_100Percent_1","PFS_FrequencyMeasuringMode_1","CDIIP_DHCPClientOnOff_1","CO_FailsafeMode_1","SU_Density_1","HO_Tag_1","HI_ShedTime_1","SPV_ClearEventList_1","HBM_BurstMinPeriod_1","HBM_BurstMinPeriod_2","HBM_BurstMinPeriod_3","HI_SourceSlaveManufacturerID_1","SU_VolumeFlow_1","PFS_StateSwitchOnValue_1","HO_EventCategoryRangeFrequencyOut_1","SU_Temperature_1","DISP_InputSelector04_1","SPV_Diag937_SevStatusClass_1","HI_CaptureMode_1","HI_SourceSlaveDeviceType_1","PFS_OperatingMode_1","HI_SourceSlotNumber_1","DISP_Value03_0Percent_1","Dev_PlantSection_1","STD_UserLevel_1","HO_Message_1","DISP_DecimalPlaces02_1","MID_FlowFilter_1","FLOW_FlowMonitoringSelector_1","CDIIP_CalibrationIPAddress_1","HO_EventCategoryElecTempHigh_1","MID_ExternalInputSelector_1","FLOW_Out3Offset_1","HO_ExpandedDeviceType_1","HO_LongTag_1","FLOW_MeasVarMonitoringDelay_1","MID_ECCDuration_1","SPV_AlarmDelay_1","HI_FailsafeValue_1","DISP_Value01_0Percent_1","DISP_IsRestoreAvailable_1","TIC_HiHiLimit_1","TIC_HiHiLimit_2","TIC_HiHiLimit_3","CDIIP_DeviceStandardGateway_1","PFS_OutSignalInvert_1","HO_TvAssign_1","PFS_FrequencyMaxValue_1","DISP_AlternatingTime_1","MID_FixedDensity_1","TIC_Control_1","TIC_Control_2","TIC_Control_3","HBM_BurstDeviceVariableCode8_1","HBM_BurstDeviceVariableCode8_2","HBM_BurstDeviceVariableCode8_3","SU_CorrVolume_1","DISP_DecimalPlaces04_1","TIC_Channel_1","TIC_Channel_2","TIC_Channel_3","DISP_FreeText_1","HBM_BurstDeviceVariableCode1_1","HBM_BurstDeviceVariableCode1_2","HBM_BurstDeviceVariableCode1_3","TIC_PresetQuantity_1","TIC_PresetQuantity_2","TIC_PresetQuantity_3","DISP_BackLight_1","FLOW_In5DampingTime_1","PFS_PulseInputSelector_1","SPV_PowerOnCounter_1","DISP_DecimalPlaces01_1","CO_FixedValue_1","HO_EventCategoryCoilSymmetry_1","HO_EventCategoryFluidTempHigh_1","SU_UserMassOffset_1","PFS_StateSwitchOnDelay_1","HI_SourceSlaveDeviceID_1","CDIIP_DeviceSubnetMask_1","CDIIP_PTPSyncState_1","TIC_SumMode_1","TIC_SumMode_2","TIC_SumMode_3","CO_Input04mA_1","SU_Mass_1","PFS_StateSwitchOffValue_1","PFS_DirectionCheckSelector_1","SPV_Diag835_SevStatusClass_1","PFS_FrequencyDamping_1","SU_Conductivity_1","HO_BurstDevVarCode4_1","PFS_FrequencyMaxFrequency_1","Dev_FluctuationLevel_1","DISP_SeparationCharacter_1","HO_MinNrPreambleResp_1","DISP_AccessCode_1","CO_Input20mA_1","CO_OperatingMode_1","FLOW_Out1Offset_1","DISP_IsCloneAvailable_1","STD_ResetWriteProtection_1","STD_ResetLevel_1","HI_SourceCommandNumber_1","MID_PowerLineSyncMode_1","PFS_PulseWidth_1","HBM_BurstDeviceVariableCode4_1","HBM_BurstDeviceVariableCode4_2","HBM_BurstDeviceVariableCode4_3","CO_InputSelector_1","SU_MassFlow_1","CO_ZoomMode_1","DISP_VisuFormat_1","SPV_EventClassRangePulseOut_1","SPV_SimulationEvent_1","CDIIP_WebserverOnOff_1","SPV_Diag862_SevStatusClass_1","FLOW_Out5Scale_1","CO_TauDamping_1","DISP_FixDisplayedInput_1","SU_UserVolumeText_1","TIC_InternalControl_1","TIC_InternalControl_2","TIC_InternalControl_3","SU_Volume_1","HBM_BurstMaxPeriod_1","HBM_BurstMaxPeriod_2","HBM_BurstMaxPeriod_3","HO_BurstDevVarCode3_1","DISP_MainMeasDesignation_1","CDIIP_AutoIPOnOff_1","PFS_FrequencyFailsafeValue_1","DISP_DampingTime_1","FLOW_Out3Scale_1","TIC_TotUnit_1","TIC_TotUnit_2","TIC_TotUnit_3","HO_EventCategoryElecTempLow_1","HO_EventCategoryRangePulseOut_1","DISP_Keylock_1","CDIIP_DebugFileUpload_1","SPV_DispFilterOption_1","PFS_MessageSelector_1","HO_SvAssign_1","SPV_Diag302_SevStatusClass_1","SPV_EventClassRangeCurrentOut_1","FLOW_Out1Scale_1","HBM_BurstDeviceVariableCode7_1","HBM_BurstDeviceVariableCode7_2","HBM_BurstDeviceVariableCode7_3","SPV_SimulationFailsafeMode_1","HO_SVSelector_1","FLOW_Out4Scale_1","Dev_DateTimeFormat_1","HO_BurstCtrl_1","HBM_BurstTriggerMode_1","HBM_BurstTriggerMode_2","HBM_BurstTriggerMode_3","SU_UserCorrVolumeOffset_1","PFS_PulseValue_1","SU_UserMassFactor_1","MID_ConductivityEnable_1","HO_BurstDevVarCode2_1","SU_UserVolumeOffset_1","HO_QVSelector_1","HO_Descriptor_1","FLOW_Out4Offset_1","CDIIP_WebserverParameterUpload_1","STD_SetWriteProtection_1","SPV_Diag531_SevStatusClass_1","HO_EventCategoryDensityMonitoring_1","HO_EventCategoryEPDNotAdjusted_1","TIC_LoLoLimit_1","TIC_LoLoLimit_2","TIC_LoLoLimit_3","HO_BurstDevVarCode1_1","SPV_Diag833_SevStatusClass_1","HO_EventCategoryFluidTempLow_1","STD_AccessCode_1","CO_FailsafeValue_1","SU_UserCorrVolumeText_1","PFS_PulseMeasuringMode_1","MID_SystemFilterCIPDelimiter_1","PFS_StateValueSelector_1","STD_DeleteCustomizedData_1","CDIIP_DeviceIPAddress_1","HO_EventCategoryRangeCurrentOut_1","CO_PowerOnValue_1","SU_UserVolumeFactor_1","FLOW_Out2Offset_1","DISP_StateOfCompDisplayAndDevice_1","HO_PVassign_1","SU_UserCorrVolumeFactor_1","Dev_CustomerName_1","HBM_BurstDeviceVariableCode6_1","HBM_BurstDeviceVariableCode6_2","HBM_BurstDeviceVariableCode6_3","HO_FinalAssemblyNumber_1","DISP_BackupAction_1","CO_CorrGain_1","HBM_BurstCommand_1","HBM_BurstCommand_2","HBM_BurstCommand_3","HO_PollingAddress_1","CDIIP_CalibrationPortAddress_1","TIC_LoLimit_1","TIC_LoLimit_2","TIC_LoLimit_3","CO_CorrOffset_1","DISP_DeviceDateTimestamp_1"),
                new ConstantLabelAttribute("DeviceModelResources","DeviceReset","af008993-8c57-342a-4c96-595f7b4d7d7e","Device reset","Auswahlparameter für die Resetebene"),
                new UserLevelAttribute(1, 2)
            };
        }

        #endregion

        #region STD_ENPDeviceName_1

        /// <summary>
        /// Builds the attributes of the device-name string. The regex ^.{0,16}$ admits zero to 16
        /// characters and EDDStringSizeAttribute(16) sets the same limit, so keep the two equal.
        /// The default is padded with trailing spaces to exactly 16 characters, which the pattern
        /// accepts.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceName_1_Attrs()
        {
            // Its dependency names only STD_LockingState_1, and its UserLevelAttribute takes 1 and
            // 4, against 1 and 3 for STD_ENPDeviceOrderCodeAPS2_1.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(75), // Command-No (write)
                new ConstantHelpLinkAttribute("STD_ENPDeviceName_1_1.html"),
                new ConstantStringDefaultAttribute("Promag 100      "),
                new ConstantStringValidationRegexAttribute("^.{0,16}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(16),
                new DependencyAttribute(typeof(STD_ENPDeviceName_1_GlobalDep), "STD_LockingState_1"),
                new ConstantLabelAttribute("DeviceModelResources","DeviceName","9cd9f6da-8e93-3a45-187f-274a69436c9a","Device name","no description available"),
                new UserLevelAttribute(1, 4)
            };
        }

        #endregion

        #region STD_ENPDeviceOrderCodeAPS2_1

        /// <summary>
        /// Builds the attributes of an order-code string limited to 20 characters, following the
        /// device-name pattern: ^.{0,20}$ and EDDStringSizeAttribute(20) set the same bound, and
        /// StringRegexValidationMatchRule is the constraint type given for that pattern.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceOrderCodeAPS2_1_Attrs()
        {
            // The default is a run of dashes, and the dependency again lists only
            // STD_LockingState_1. Changing the limit means editing both the regex and the size,
            // and the default must still fit the new bound.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(111), // Command-No (write)
                new ConstantHelpLinkAttribute("STD_ENPDeviceOrderCodeAPS2_1_1.html"),
                new ConstantStringDefaultAttribute("--------------------"),
                new ConstantStringValidationRegexAttribute("^.{0,20}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(20),
                new DependencyAttribute(typeof(STD_ENPDeviceOrderCodeAPS2_1_GlobalDep), "STD_LockingState_1"),
                new ConstantLabelAttribute("DeviceModelResources","ExtendedOrderCodeX_2","f0194d21-705e-d1c6-8ef4-ab99a68ec1d9","Extended order code 2","no description available"),
                new UserLevelAttribute(1, 3)
            };
        }

        #endregion

        #endregion

    }
}
