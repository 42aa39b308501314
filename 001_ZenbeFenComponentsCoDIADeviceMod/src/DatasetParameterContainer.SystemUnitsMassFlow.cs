/*
 * Builds, for each device parameter, the fixed set of decorator attributes that describe it to the
 * data object framework. These cover its HART communication setting, default, display format,
 * validation constraint and user-level setting. The unit and text parameters also get labels and
 * dependency and refresh links to other parameters by name. Each static method allocates an array
 * sized to its attribute count, fills every slot in order and returns a new array on every call,
 * so no state is shared between calls or methods. Parameters are tied together only through the
 * name strings inside DependencyAttribute and RefreshParametersAttribute, so those strings must
 * match the container's parameter names exactly.
 */
using CoDIA.Services;
using CoDIA.BasicDataTypes;

using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Dependencies;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {

        /// <summary>
        /// Offline-style mass unit entry with only a help link, default, enumeration list and enum
        /// validation, and no HART setting, label or user level. Its default 1088 is a raw U16
        /// value offered through the Mass_ENUM16 list.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_Mass_1_Local_Attrs()
        {
            // The array length is the exact attribute count. Adding an attribute means raising
            // this size, or the new index throws IndexOutOfRangeException, while a slot left
            // unassigned stays null. The same holds for every method in this file.
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[4];
            dda[0] = new ConstantHelpLinkAttribute("");
            dda[1] = new ConstantU16DefaultAttribute(1088);
            dda[2] = new DynamicEDDEnumeratedListAttribute(typeof(Mass_ENUM16));
            dda[3] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            return dda;
        }

        /// <summary>
        /// Hidden factor parameter: not printable, HART setting 461, float default 1, edit format
        /// "6.4f", and a FloatMinMaxRule constraint given the extra argument 0.00001f. The three
        /// factor methods here differ only in their HART value (461, 484, 478).
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserVolumeFlowPerMinuteFactor_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[8];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)461);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantFloatDefaultAttribute(1);
            dda[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[7] = new UserLevelValidityAttribute(5);
            return dda;
        }

        /// <summary>
        /// Hidden per-second user mass text. The regex ^.{0,14}$ accepts 0 to 14 characters,
        /// matching EDDStringSizeAttribute(14), and the default "User mass/s" is 11 characters, so
        /// it passes. Changing the allowed length means changing the regex and the size attribute
        /// together.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerSecond_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[9];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)439);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantStringDefaultAttribute("User mass/s");
            dda[5] = new ConstantStringValidationRegexAttribute("^.{0,14}$");
            dda[6] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
            dda[7] = new EDDStringSizeAttribute(14);
            dda[8] = new UserLevelValidityAttribute(5);
            return dda;
        }

        /// <summary>
        /// Offset parameters carry seven attributes: the factor layout without
        /// ConstantFloatDefaultAttribute. So unlike the factors, which default to 1, no default
        /// value is declared here.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserVolumeFlowPerDayOffset_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[7];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)468);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[6] = new UserLevelValidityAttribute(5);
            return dda;
        }

        /// <summary>
        /// Mass flow per-day offset with HART setting 450, otherwise identical to the other offset
        /// methods in this file.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerDayOffset_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[7];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)450);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[6] = new UserLevelValidityAttribute(5);
            return dda;
        }



        /// <summary>
        /// Visible user volume text with help page, label and user level. The default "User vol."
        /// is 9 characters, within the 10 allowed by both the regex and EDDStringSizeAttribute(10).
        /// Its only dependency input is STD_LockingState_1, handled by
        /// SU_UserVolumeText_1_GlobalDep.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserVolumeText_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[11];
            dda[0] = new CommunicationConfigHARTAttribute((short)454);
            dda[1] = new ConstantHelpLinkAttribute("SU_UserVolumeText_1_1.html");
            dda[2] = new ConstantStringDefaultAttribute("User vol.");
            dda[3] = new ConstantStringValidationRegexAttribute("^.{0,10}$");
            dda[4] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
            dda[5] = new EDDStringSizeAttribute(10);
            dda[6] = new DependencyAttribute(typeof(SU_UserVolumeText_1_GlobalDep), "STD_LockingState_1");
            // Fourteen names are listed for refresh: the factor, offset and text for each of the
            // four volume flow time bases (day, hour, minute, second), plus SU_Volume_1 and
            // SU_VolumeFlow_1.
            dda[7] = new RefreshParametersAttribute("SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerDayText_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerHourText_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerMinuteText_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_UserVolumeFlowPerSecondText_1", "SU_Volume_1", "SU_VolumeFlow_1");
            // Each labeled parameter in this file uses dataset affinity 3 with the shared
            // _String_UpDownloadDatasetParameter field of this partial class.
            dda[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            dda[9] = new ConstantLabelAttribute("DeviceModelResources", "UserVolumeText", "c6f7f6e0-e604-c1ba-3375-666f7a5e699a", "User volume text", "no description available");
            dda[10] = new UserLevelAttribute(1,2);
            return dda;
        }

        /// <summary>
        /// Corrected volume flow per-day factor, HART setting 484, with the same default of 1, edit
        /// format and FloatMinMaxRule as the other factors.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerDayFact_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[8];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)484);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantFloatDefaultAttribute(1);
            dda[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[7] = new UserLevelValidityAttribute(5);
            return dda;
        }


        /// <summary>
        /// Per-minute counterpart of SU_UserMassFlowPerSecond_1 with HART setting 442. The default
        /// "User mass/min" is 13 characters, one under the 14-character limit.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerMinute_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[9];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)442);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantStringDefaultAttribute("User mass/min");
            dda[5] = new ConstantStringValidationRegexAttribute("^.{0,14}$");
            dda[6] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
            dda[7] = new EDDStringSizeAttribute(14);
            dda[8] = new UserLevelValidityAttribute(5);
            return dda;
        }



        /// <summary>
        /// The four offset methods differ only in their HART setting (468, 450, 476, 441). A change
        /// to the offset format or constraint therefore has to be repeated in each of them.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerSecondOff_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[7];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)476);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[6] = new UserLevelValidityAttribute(5);
            return dda;
        }


        /// <summary>
        /// Mass flow per-second offset, HART setting 441, same shape as the other offsets.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserMassFlowPerSecondOffset_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[7];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)441);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[6] = new UserLevelValidityAttribute(5);
            return dda;
        }

        /// <summary>
        /// Corrected volume flow per-minute factor, HART setting 478, same shape as the other
        /// factors.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeFlowPerMinuteFact_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[8];
            dda[0] = new DeviceReadableWritableAttribute(true, false);
            dda[1] = new NotPrintableAttribute();
            dda[2] = new CommunicationConfigHARTAttribute((short)478);
            dda[3] = new ConstantHelpLinkAttribute("");
            dda[4] = new ConstantFloatDefaultAttribute(1);
            dda[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[7] = new UserLevelValidityAttribute(5);
            return dda;
        }

          /// <summary>
          /// Mass flow unit selector with HART setting 433 and default 1324 from MassFlow_ENUM16.
          /// It is the only parameter here with two dependencies, a refresh list and a tooltip
          /// resource.
          /// </summary>
          static DataObjectDecoratorAttributeBase[] SU_MassFlow_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[12];
            dda[0] = new CommunicationConfigHARTAttribute((short)433);
            dda[1] = new ConstantHelpLinkAttribute("SU_MassFlow_1_1.html");
            dda[2] = new ConstantU16DefaultAttribute(1324);
            dda[3] = new DynamicEDDEnumeratedListAttribute(typeof(MassFlow_ENUM16));
            dda[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // Global dependency inputs are the locking state and the four per-time user mass flow
            // parameters (day, hour, minute, second), evaluated by SU_MassFlow_1_GlobalDep.
            dda[5] = new DependencyAttribute(typeof(SU_MassFlow_1_GlobalDep), "STD_LockingState_1", "SU_UserMassFlowPerDay_1", "SU_UserMassFlowPerHour_1", "SU_UserMassFlowPerMinute_1", "SU_UserMassFlowPerSecond_1");
            // Seventeen parameters from the FLOW, PFS, DISP, HO and CO groups are listed for
            // refresh when this unit parameter changes.
            dda[6] = new RefreshParametersAttribute("FLOW_LowFlowLimit_1", "PFS_FrequencyMinValue_1", "DISP_Value03_100Percent_1", "DISP_Value01_100Percent_1", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "FLOW_Out2Value_1", "DISP_Value01_0Percent_1", "PFS_FrequencyMaxValue_1", "HO_TvValue_1", "CO_Input04mA_1", "PFS_StateSwitchOffValue_1", "CO_Input20mA_1", "HO_PvValue_1", "FLOW_SimulationValue_1");
            // The offline unit dependency takes SU_MassFlow_1_Local first. It then lists each of
            // the seventeen refreshed names above, the eight user mass flow factor and offset
            // parameters, and eleven selector parameters, so the refresh list is a subset of these
            // inputs.
            dda[7] = new DependencyAttribute(typeof(SU_MassFlow_1_OfflineUnitDep), "SU_MassFlow_1_Local", "PFS_FrequencyMinValue_1", "DISP_Value03_100Percent_1", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "FLOW_Out2Value_1", "DISP_Value01_0Percent_1", "HO_TvValue_1", "DISP_Value01_100Percent_1", "HO_PvValue_1", "CO_Input20mA_1", "PFS_FrequencyMaxValue_1", "FLOW_SimulationValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "CO_Input04mA_1", "PFS_StateSwitchOffValue_1", "FLOW_LowFlowLimit_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "PFS_FrequencyInputSelector_1", "DISP_InputSelector03_1", "HO_QVSelector_1", "PFS_LimitCheckSelector_1", "DISP_InputSelector01_1", "HO_TVSelector_1", "HO_PVSelector_1", "CO_InputSelector_1", "FLOW_SimulationSelector_1", "HO_SVSelector_1", "FLOW_FlowMonitoringSelector_1");
            dda[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            dda[9] = new ConstantLabelAttribute("DeviceModelResources", "MassFlowUnit", "5c745586-7a87-485a-487a-6e816b4a79a2", "Mass flow unit", "no description available");
            // Besides the label, this parameter has a ConstantHelpAttribute tooltip resource keyed
            // MassFlowUnit_TT, which no other method in this file sets.
            dda[10] = new ConstantHelpAttribute("DeviceModelResources", "MassFlowUnit_TT", "949e8d7f-818d-4a37-5c91-885f576b8795", "Select mass flow unit", "no description available");
            dda[11] = new UserLevelAttribute(1,2);
            return dda;
        }

        /// <summary>
        /// Local copy of the mass flow unit that feeds SU_MassFlow_1_OfflineUnitDep. Its default
        /// 1324 and enum type match SU_MassFlow_1, so both start on the same unit value.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_MassFlow_1_Local_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[4];
            dda[0] = new ConstantHelpLinkAttribute("");
            dda[1] = new ConstantU16DefaultAttribute(1324);
            dda[2] = new DynamicEDDEnumeratedListAttribute(typeof(MassFlow_ENUM16));
            dda[3] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            return dda;
        }

        /// <summary>
        /// Visible corrected volume offset with help page, label and user level but no declared
        /// default. ConstantRangeAttribute spans -3.4E+38 to 3.4E+38, just inside float.MaxValue
        /// (about 3.4028E+38), so nearly any finite float is in range.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] SU_UserCorrVolumeOffset_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] dda = new DataObjectDecoratorAttributeBase[10];
            dda[0] = new CommunicationConfigHARTAttribute((short)473);
            dda[1] = new ConstantHelpLinkAttribute("SU_UserCorrVolumeOffset_1_1.html");
            dda[2] = new ConstantRangeAttribute(-3.4E+38f, 3.4E+38f);
            dda[3] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            dda[4] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001f);
            dda[5] = new DependencyAttribute(typeof(SU_UserCorrVolumeOffset_1_GlobalDep), "STD_LockingState_1");
            // Refresh covers SU_CorrVolume_1, SU_CorrVolumeFlow_1 and SU_UserCorrVolumeFactor_1.
            // It also covers the factor, offset and text for each of the four corrected volume
            // flow time bases, plus the corrected volume offset and text entries.
            dda[6] = new RefreshParametersAttribute("SU_CorrVolume_1", "SU_CorrVolumeFlow_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerDayText_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerHourText_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerMinuteText_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserCorrVolumeFlowPerSecondText_1", "SU_UserCorrVolumeOffset_1", "SU_UserCorrVolumeText_1");
            dda[7] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            dda[8] = new ConstantLabelAttribute("DeviceModelResources", "UserCorrVolumeOffset", "13525e7a-e503-aca8-beeb-f0d6f69d93f6", "User corrected volume offset", "This is the conversion offset the user must enter to have the mass values converted in the device used baseunit. Thus the unit of this parameter is the baseunit used by the device for that unit list");
            dda[9] = new UserLevelAttribute(1,2);
            return dda;
        }
    }
}
