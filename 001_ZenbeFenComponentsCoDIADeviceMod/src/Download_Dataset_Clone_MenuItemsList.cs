/*
 * Builds a fixed, ordered list of menu entries, each naming one device parameter by a string key.
 * The class implements IEDDMenuItemsListProvider through its single method, GetList. Each call
 * creates a new array of ParameterMenuListItem objects from hard-coded names. Nothing is read from
 * the device, from configuration or from shared state, so the result depends only on the literals
 * in this file. No call order is required.
 */
using System.Resources;
using CoDIA.Frameworks.DeviceApplicationModules.CommonDataObjects.Events;
using CoDIA.Frameworks.DeviceApplicationModules.CommonDataObjects.Exceptions;
using CoDIA.Frameworks.DeviceApplicationModules.CommonDataObjects.ExecutionRequests;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.Interfaces;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Interfaces;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;
using CoDIA.Infrastructure.Interfaces;
using CoDIA.Services.Objectives;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.Measurement;

using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.ParameterClasses;
using CoDIA.Extension.EDDDataTypes.ParameterClasses.Interfaces;
using CoDIA.Extension.EDDDataTypes.Parameters;
using CoDIA.Extension.EDDDataTypes.Parameters.Interfaces;
using CoDIA.Extension.EDDDataTypes.Reference;
using CoDIA.Extension.EDDDataTypes.Visualization;
using CoDIA.BasicDataTypes;
using CoDIA.BasicDataTypes.Numeric;
using CoDIA.InformationModel;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// Has no fields, constructor or other members, so instances hold no state and any number of
    /// them behave the same. No access modifier is given on this top-level class, so C# makes it
    /// internal, visible only inside its own assembly.
    /// </summary>
    class Download_Dataset_Clone_MenuItemsList : IEDDMenuItemsListProvider
    {
        /// <summary>
        /// Allocates a fresh array and fresh items on every call, so a caller that reorders,
        /// replaces or nulls out entries in the returned array does not change what the next call
        /// returns. The method never returns null or an empty array, since the initializer is a
        /// non-empty constant list with no conditions or loops. The declared element type is
        /// MenuListItem while every element created is a ParameterMenuListItem, so a caller that
        /// works only with MenuListItem can still receive these entries.
        /// </summary>
        public global::CoDIA.Extension.EDDDataTypes.ListItem.MenuListItem[] GetList()
        {
            // The entries appear in the returned array in exactly the order written here, and
            // nothing in this method sorts or removes duplicates. Names ending in a numeric suffix
            // form repeated blocks, one block per index. For example, the block of TIC_ names for
            // index 1 ends with "TIC_Channel_1", and the block for index 2 starts right after it
            // with "TIC_FailsafeMode_2". The HBM_ names follow the same pattern for their indexes
            // 1 to 3. To add or drop a parameter for one index, keep the blocks for the other
            // indexes in step by hand, because this code does not check their sizes or order
            // against each other. The strings are passed as given; this class checks none of them
            // for spelling, case or existence, so a mistyped name still produces an item here.
            return new global::CoDIA.Extension.EDDDataTypes.ListItem.MenuListItem[]
				{
					new ParameterMenuListItem("TIC_TotUnit_1"),
					new ParameterMenuListItem("TIC_TotUnit_2"),
					new ParameterMenuListItem("TIC_TotUnit_3"),
					new ParameterMenuListItem("SU_Density_1"),
					new ParameterMenuListItem("SU_MassFlow_1"),
					new ParameterMenuListItem("SU_CorrVolumeFlow_1"),
					new ParameterMenuListItem("SU_Temperature_1"),
					new ParameterMenuListItem("SU_VolumeFlow_1"),
					new ParameterMenuListItem("SU_Volume_1"),
					new ParameterMenuListItem("SU_Mass_1"),
					new ParameterMenuListItem("SU_CorrVolume_1"),
					new ParameterMenuListItem("SU_Conductivity_1"),
					new ParameterMenuListItem("PFS_FrequencyInputSelector_1"),
					new ParameterMenuListItem("PFS_PulseInputSelector_1"),
					new ParameterMenuListItem("PFS_LimitCheckSelector_1"),
					new ParameterMenuListItem("CO_InputSelector_1"),
					new ParameterMenuListItem("CO_OperatingMode_1"),
					new ParameterMenuListItem("HO_SVSelector_1"),
					new ParameterMenuListItem("HO_TVSelector_1"),
					new ParameterMenuListItem("HO_QVSelector_1"),
					new ParameterMenuListItem("FLOW_FlowMonitoringSelector_1"),
					new ParameterMenuListItem("DISP_InputSelector01_1"),
					new ParameterMenuListItem("DISP_InputSelector03_1"),
					new ParameterMenuListItem("SU_UserMassFactor_1"),
					new ParameterMenuListItem("SU_UserMassOffset_1"),
					new ParameterMenuListItem("SU_UserVolumeFactor_1"),
					new ParameterMenuListItem("SU_UserVolumeOffset_1"),
					new ParameterMenuListItem("SU_UserCorrVolumeFactor_1"),
					new ParameterMenuListItem("SU_UserCorrVolumeOffset_1"),
					new ParameterMenuListItem("PFS_FrequencyDamping_1"),
					new ParameterMenuListItem("PFS_FrequencyFailsafeMode_1"),
					new ParameterMenuListItem("PFS_FrequencyFailsafeValue_1"),
					new ParameterMenuListItem("PFS_FrequencyMaxFrequency_1"),
					new ParameterMenuListItem("PFS_FrequencyMaxValue_1"),
					new ParameterMenuListItem("PFS_FrequencyMeasuringMode_1"),
					new ParameterMenuListItem("PFS_FrequencyMinFrequency_1"),
					new ParameterMenuListItem("PFS_FrequencyMinValue_1"),
					new ParameterMenuListItem("PFS_OperatingMode_1"),
					new ParameterMenuListItem("PFS_OutSignalInvert_1"),
					new ParameterMenuListItem("PFS_PulseFailsafeMode_1"),
					new ParameterMenuListItem("PFS_PulseMeasuringMode_1"),
					new ParameterMenuListItem("PFS_PulseValue_1"),
					new ParameterMenuListItem("PFS_PulseWidth_1"),
					new ParameterMenuListItem("PFS_StateSwitchOffDelay_1"),
					new ParameterMenuListItem("PFS_StateSwitchOffValue_1"),
					new ParameterMenuListItem("PFS_StateSwitchOnDelay_1"),
					new ParameterMenuListItem("PFS_StateSwitchOnValue_1"),
					new ParameterMenuListItem("PFS_StateMode_1"),
					new ParameterMenuListItem("PFS_MessageSelector_1"),
					new ParameterMenuListItem("PFS_DirectionCheckSelector_1"),
					new ParameterMenuListItem("PFS_StateValueSelector_1"),
					new ParameterMenuListItem("PFS_StateFailsafeMode_1"),
					new ParameterMenuListItem("TIC_FailsafeMode_1"),
					new ParameterMenuListItem("TIC_HiHiLimit_1"),
					new ParameterMenuListItem("TIC_HiLimit_1"),
					new ParameterMenuListItem("TIC_SumMode_1"),
					new ParameterMenuListItem("TIC_LimitHysteresis_1"),
					new ParameterMenuListItem("TIC_LoLimit_1"),
					new ParameterMenuListItem("TIC_LoLoLimit_1"),
					new ParameterMenuListItem("TIC_PresetQuantity_1"),
					new ParameterMenuListItem("TIC_Control_1"),
					new ParameterMenuListItem("TIC_InternalControl_1"),
					new ParameterMenuListItem("TIC_Channel_1"),
					new ParameterMenuListItem("TIC_FailsafeMode_2"),
					new ParameterMenuListItem("TIC_HiHiLimit_2"),
					new ParameterMenuListItem("TIC_HiLimit_2"),
					new ParameterMenuListItem("TIC_SumMode_2"),
					new ParameterMenuListItem("TIC_LimitHysteresis_2"),
					new ParameterMenuListItem("TIC_LoLimit_2"),
					new ParameterMenuListItem("TIC_LoLoLimit_2"),
					new ParameterMenuListItem("TIC_PresetQuantity_2"),
					new ParameterMenuListItem("TIC_Control_2"),
					new ParameterMenuListItem("TIC_InternalControl_2"),
					new ParameterMenuListItem("TIC_Channel_2"),
					new ParameterMenuListItem("TIC_FailsafeMode_3"),
					new ParameterMenuListItem("TIC_HiHiLimit_3"),
					new ParameterMenuListItem("TIC_HiLimit_3"),
					new ParameterMenuListItem("TIC_SumMode_3"),
					new ParameterMenuListItem("TIC_LimitHysteresis_3"),
					new ParameterMenuListItem("TIC_LoLimit_3"),
					new ParameterMenuListItem("TIC_LoLoLimit_3"),
					new ParameterMenuListItem("TIC_PresetQuantity_3"),
					new ParameterMenuListItem("TIC_Control_3"),
					new ParameterMenuListItem("TIC_InternalControl_3"),
					new ParameterMenuListItem("TIC_Channel_3"),
					new ParameterMenuListItem("HI_CaptureMode_1"),
					new ParameterMenuListItem("HI_SourceSlaveManufacturerID_1"),
					new ParameterMenuListItem("HI_SourceSlaveDeviceType_1"),
					new ParameterMenuListItem("HI_SourceSlaveDeviceID_1"),
					new ParameterMenuListItem("HI_SourceCommandNumber_1"),
					new ParameterMenuListItem("HI_SourceSlotNumber_1"),
					new ParameterMenuListItem("HI_ShedTime_1"),
					new ParameterMenuListItem("HI_FailsafeMode_1"),
					new ParameterMenuListItem("HI_FailsafeValue_1"),
					new ParameterMenuListItem("HBM_BurstControl_1"),
					new ParameterMenuListItem("HBM_BurstCommand_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode1_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode2_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode3_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode4_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode5_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode6_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode7_1"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode8_1"),
					new ParameterMenuListItem("HBM_BurstControl_2"),
					new ParameterMenuListItem("HBM_BurstCommand_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode1_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode2_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode3_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode4_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode5_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode6_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode7_2"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode8_2"),
					new ParameterMenuListItem("HBM_BurstControl_3"),
					new ParameterMenuListItem("HBM_BurstCommand_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode1_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode2_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode3_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode4_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode5_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode6_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode7_3"),
					new ParameterMenuListItem("HBM_BurstDeviceVariableCode8_3"),
					new ParameterMenuListItem("CO_TauDamping_1"),
					new ParameterMenuListItem("CO_FailsafeMode_1"),
					new ParameterMenuListItem("CO_FailsafeValue_1"),
					new ParameterMenuListItem("CO_FixedValue_1"),
					new ParameterMenuListItem("CO_MeasuringMode_1"),
					new ParameterMenuListItem("CO_ZoomMode_1"),
					new ParameterMenuListItem("CO_Input04mA_1"),
					new ParameterMenuListItem("CO_Input20mA_1"),
					new ParameterMenuListItem("CO_PowerOnMode_1"),
					new ParameterMenuListItem("CO_PowerOnValue_1"),
					new ParameterMenuListItem("SPV_DispFilterOption_1"),
					new ParameterMenuListItem("SPV_EventClassIncompHWConfiguration_1"),
					new ParameterMenuListItem("SPV_EventClassRangeCurrentOut_1"),
					new ParameterMenuListItem("SPV_EventClassRangeFrequencyOut_1"),
					new ParameterMenuListItem("SPV_EventClassRangePulseOut_1"),
					new ParameterMenuListItem("SPV_AlarmDelay_1"),
					new ParameterMenuListItem("SPV_Diag832_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag835_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag834_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag833_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag531_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag937_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag302_SevStatusClass_1"),
					new ParameterMenuListItem("SPV_Diag862_SevStatusClass_1"),
					new ParameterMenuListItem("CDIIP_WebserverLanguage_1"),
					new ParameterMenuListItem("CDIIP_WebserverOnOff_1"),
					new ParameterMenuListItem("HO_BurstCtrl_1"),
					new ParameterMenuListItem("HO_BurstDevVarCode1_1"),
					new ParameterMenuListItem("HO_MinNrPreambleResp_1"),
					new ParameterMenuListItem("HO_EventCategoryRangeCurrentOut_1"),
					new ParameterMenuListItem("HO_BurstDevVarCode4_1"),
					new ParameterMenuListItem("HO_BurstDevVarCode3_1"),
					new ParameterMenuListItem("HO_BurstDevVarCode2_1"),
					new ParameterMenuListItem("HO_BurstCmd_1"),
					new ParameterMenuListItem("HO_EventCategoryDensityMonitoring_1"),
					new ParameterMenuListItem("HO_EventCategoryElecTempHigh_1"),
					new ParameterMenuListItem("HO_EventCategoryElecTempLow_1"),
					new ParameterMenuListItem("HO_EventCategoryFluidTempHigh_1"),
					new ParameterMenuListItem("HO_EventCategoryFluidTempLow_1"),
					new ParameterMenuListItem("HO_EventCategoryRangeFrequencyOut_1"),
					new ParameterMenuListItem("HO_EventCategoryRangePulseOut_1"),
					new ParameterMenuListItem("HO_EventCategoryCoilResistance_1"),
					new ParameterMenuListItem("HO_EventCategoryCoilSymmetry_1"),
					new ParameterMenuListItem("HO_EventCategoryEPDNotAdjusted_1"),
					new ParameterMenuListItem("Dev_DateTimeFormat_1"),
					new ParameterMenuListItem("FLOW_LowFlowHysteresis_1"),
					new ParameterMenuListItem("FLOW_PressureShockSuppression_1"),
					new ParameterMenuListItem("FLOW_MeasVarMonitoringSelector_1"),
					new ParameterMenuListItem("FLOW_MeasVarMonitoringDelay_1"),
					new ParameterMenuListItem("FLOW_LowFlowLimit_1"),
					new ParameterMenuListItem("FLOW_In3DampingTime_1"),
					new ParameterMenuListItem("FLOW_In5DampingTime_1"),
					new ParameterMenuListItem("FLOW_ReferenceDensity_1"),
					new ParameterMenuListItem("MID_SystemFilterMode_1"),
					new ParameterMenuListItem("MID_SystemFilterCIPDepth_1"),
					new ParameterMenuListItem("MID_ECCOffOn_1"),
					new ParameterMenuListItem("MID_SystemFilterCIPDelimiter_1"),
					new ParameterMenuListItem("MID_EPDEmptyAdjustValue_1"),
					new ParameterMenuListItem("MID_EPDFullAdjustValue_1"),
					new ParameterMenuListItem("MID_EPDThreshold_1"),
					new ParameterMenuListItem("MID_ECCRepetitionTime_1"),
					new ParameterMenuListItem("MID_ECCDuration_1"),
					new ParameterMenuListItem("MID_ECCRecoveryTime_1"),
					new ParameterMenuListItem("MID_PowerLineSyncMode_1"),
					new ParameterMenuListItem("MID_FlowFilter_1"),
					new ParameterMenuListItem("MID_FixedDensity_1"),
					new ParameterMenuListItem("MID_ExternalInputSelector_1"),
					new ParameterMenuListItem("DISP_AlternatingTime_1"),
					new ParameterMenuListItem("DISP_BackLight_1"),
					new ParameterMenuListItem("DISP_Keylock_1"),
					new ParameterMenuListItem("DISP_Contrast_1"),
					new ParameterMenuListItem("DISP_DampingTime_1"),
					new ParameterMenuListItem("DISP_DecimalPlaces01_1"),
					new ParameterMenuListItem("DISP_FixDisplayedInput_1"),
					new ParameterMenuListItem("DISP_FreeText_1"),
					new ParameterMenuListItem("DISP_InputSelector02_1"),
					new ParameterMenuListItem("DISP_InputSelector04_1"),
					new ParameterMenuListItem("DISP_Language_1"),
					new ParameterMenuListItem("DISP_MainMeasDesignation_1"),
					new ParameterMenuListItem("DISP_MainMeasFormat_1"),
					new ParameterMenuListItem("DISP_SeparationCharacter_1"),
					new ParameterMenuListItem("DISP_VisuFormat_1"),
					new ParameterMenuListItem("DISP_PrivateCode_1"),
					new ParameterMenuListItem("DISP_DecimalPlaces02_1"),
					new ParameterMenuListItem("DISP_DecimalPlaces03_1"),
					new ParameterMenuListItem("DISP_DecimalPlaces04_1"),
					new ParameterMenuListItem("DISP_Value01_0Percent_1"),
					new ParameterMenuListItem("DISP_Value03_0Percent_1"),
					new ParameterMenuListItem("DISP_Value01_100Percent_1"),
					new ParameterMenuListItem("DISP_Value03_100Percent_1"),
					new ParameterMenuListItem("SU_UserMassText_1"),
					new ParameterMenuListItem("SU_UserVolumeText_1"),
					new ParameterMenuListItem("SU_UserCorrVolumeText_1"),

}
// This semicolon ends the return statement whose array initializer closes on the line above. The
// last entry before the closing brace ends with a comma, which C# allows in array initializers, so
// a new name can be appended as its own line without editing the previous last entry.
;
        }


    }
}
