/*
 * Builds, for seven pulse, frequency and switch parameters, the arrays of decorator attributes
 * that describe each one: its HART communication number, default, range or enumeration, display
 * format, unit, label and help text, validation rule, the parameters it depends on and the
 * parameters to refresh after it changes. Each method is private, static and stateless and returns
 * a newly allocated array on every call, so the methods can run in any order and no array is
 * shared between calls. The only shared input is the _String_UpDownloadDatasetParameter field,
 * which six of the seven arrays pass to their DatasetAffinityAttribute. Every dependency list
 * starts with the "$.Parameters.PulseFrequencyState_ActInstance" path and also names
 * "STD_LockingState_1".
 */
using System;
using System.Diagnostics;
using CoDIA.Services.TransactionRollback;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Communication;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Frameworks.DeviceApplicationModules;
using CoDIA.Services.Download;
using CoDIA.Services.Upload;
using CoDIA.Frameworks.DeviceApplicationModules.DataFlows.DataFlowGraphElements;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.CommonAttributes.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Components.Communication.HART;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer: DataObjectContainerBase
    {
        /// <summary>
        /// Attributes for the damping mapping parameter. It is the one array here that carries
        /// NotPersistentAttribute and has no DatasetAffinityAttribute, so it is the only parameter
        /// in this group not tied to the upload/download parameter dataset.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_MapDampingFreqOutput_1_Attrs() {
        	// The default of 1 lies inside the 0 to 999.9 range, and the "6.2f" format gives a
        	// width of six with two decimals, so the default shows as "  1.00" in seconds.
        	// FloatMinMaxRule gets the same 1E-05F argument here as in the other two float
        	// parameters of this group. The refresh list names this parameter itself as well as
        	// PFS_FrequencyDamping_1. The dependency list includes PFS_FrequencyInputSelector_1,
        	// as PFS_FrequencyMinFrequency_1 does.
        	return new DataObjectDecoratorAttributeBase[]{
        		new NotPersistentAttribute(), new CommunicationConfigHARTAttribute(426),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_MapDampingFreqOutput_1_1.html"),
        		new ConstantFloatDefaultAttribute(1f), new ConstantRangeAttribute(0f, 999.9f), new ConstantEDDEditDisplayFormatAttribute("6.2f"),
        		new ConstantUnitAttribute("DeviceModelResources", "Second_s", "ca90927c-927c-3934-7782-6f7c5b56428e", "s", "UNIT"),
        		new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F), 
        		new DependencyAttribute(typeof(PFS_MapDampingFreqOutput_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","PFS_FrequencyInputSelector_1","PFS_OperatingMode_1","STD_LockingState_1"}), 
        		new RefreshParametersAttribute(new String[]{
        		"PFS_FrequencyDamping_1","PFS_MapDampingFreqOutput_1"}), new ConstantLabelAttribute("DeviceModelResources", "DampingOutputX_1", "e5c2f3fb-e302-a5b0-940b-d3d8fdc2bcbc", "Damping output 1", "Mapping of damping of pfs. Previously DEV_MapDampingFreqOutput"),
        		new ConstantHelpAttribute("DeviceModelResources", "DampingOutput_TT", "8ee803e8-fbea-a083-ecf6-dff1cfb596e2", "Set reaction time for output signal to fluctuations in the measured value", "Mapping of damping of pfs. Previously DEV_MapDampingFreqOutput"),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the operating mode. It is the only array of the seven without
        /// NotVisibleAttribute. Its dependency list holds just the active-instance path and the
        /// locking state. Each of the other six parameters lists PFS_OperatingMode_1 among its
        /// dependencies, so the other six depend on this parameter's value.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_OperatingMode_1_Attrs() {
        	// The default is a literal cast to UInt16 and is paired with the
        	// PFSOperatingMode_ENUM16 enumerated list and the EDDEnumValidationRule constraint. A
        	// change to this parameter names five simulation parameters to refresh. If the
        	// enumeration changes, keep the default among its values.
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(398),
        		new ConstantHelpLinkAttribute("PFS_OperatingMode_1_1.html"), new ConstantU16DefaultAttribute((UInt16)(32935)),
        		new ConstantEDDEnumeratedListAttribute(typeof(PFSOperatingMode_ENUM16)),
        		new ConstraintAttribute(typeof(EDDEnumValidationRule)), 
        		new DependencyAttribute(typeof(PFS_OperatingMode_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","STD_LockingState_1"}), 
        		new RefreshParametersAttribute(new String[]{
        		"PFS_FrequencySimulationMode_1","PFS_FrequencySimulationValue_1","PFS_PulseSimulationMode_1","PFS_PulseSimulationValue_1","PFS_StateSimulationMode_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "OperatingMode", "b7f1f2c1-0cee-9c37-277f-3c776d7a66a7", "Operating mode", "Previous: Betriebsart, Betriebsart (P/F/S) des Funktionsblocks"),
        		new ConstantHelpAttribute("DeviceModelResources", "OperatingModeOutput_TT", "bde7c811-e8e1-768b-d5cf-f3d5e6ace091", "Define the output as a pulse, frequency or switch output", "Previous: Betriebsart, Betriebsart (P/F/S) des Funktionsblocks"),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the failure mode of the state output. Its dependency list is the same as
        /// those of PFS_MessageSelector_1 and PFS_StateValueSelector_1: the active-instance path,
        /// the operating mode, PFS_StateMode_1 and the locking state. Changes to those lists should
        /// be kept in step for the three state parameters.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_StateFailsafeMode_1_Attrs() {
        	// Like the other enumerated parameters, it takes a UInt16 literal default checked
        	// through EDDEnumValidationRule against its enumeration type, here
        	// SFailsafeMode_ENUM16. It has no RefreshParametersAttribute, so a change names no
        	// other parameter to refresh.
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(421),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_StateFailsafeMode_1_1.html"),
        		new ConstantU16DefaultAttribute((UInt16)(32988)),
        		new ConstantEDDEnumeratedListAttribute(typeof(SFailsafeMode_ENUM16)),
        		new ConstraintAttribute(typeof(EDDEnumValidationRule)), 
        		new DependencyAttribute(typeof(PFS_StateFailsafeMode_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "FailureMode", "afea060d-f3d9-a689-ca84-566a35694f66", "Failure mode", "Previous: Fehlerverhalten,Das Fehlerverhalten definiert das Verhalten des Impulsausgangs beim Auftreten einer Statusmeldung welche auf den Statusausgang wirken soll."),
        		new ConstantHelpAttribute("DeviceModelResources", "FailureModeOutputs_TT", "0b4f14f8-d3eb-79b9-b5ee-e599ebb5bee8", "Define output behavior in alarm condition", "Previous: Fehlerverhalten,Das Fehlerverhalten definiert das Verhalten des Impulsausgangs beim Auftreten einer Statusmeldung welche auf den Statusausgang wirken soll."),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the switch-off value. It is the only parameter here that uses the Dynamic
        /// variants of the default, range and unit attributes where the others use Constant ones.
        /// Its dependency list is by far the longest. Besides the usual operating mode, state mode
        /// and locking state, it names the measured quantities (mass, volume, corrected volume
        /// flow, conductivity, temperature), every user factor and offset for those units,
        /// PFS_LimitCheckSelector_1 and the three totalizer units TIC_TotUnit_1 to TIC_TotUnit_3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_StateSwitchOffValue_1_Attrs() {
        	// The range spans float.MinValue to float.MaxValue, so the range attribute sets no
        	// bound beyond what a float can hold. The "6.4f" format shows four decimals, so the
        	// default 0 appears as "0.0000". The unit is given through the "_unit" resource key
        	// with the text "unit", not a fixed unit such as "s" or "Hz".
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(413),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_StateSwitchOffValue_1_1.html"),
        		new DynamicFloatDefaultAttribute(0f),
        		new DynamicRangeAttribute(float.MinValue, float.MaxValue), new ConstantEDDEditDisplayFormatAttribute("6.4f"), 
        		new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F), 
        		new DynamicUnitAttribute("DeviceModelResources", "_unit", "5da8b1ac-a1a6-6b58-7657-50837a737b47", "unit", "UNIT"), 
        		new DependencyAttribute(typeof(PFS_StateSwitchOffValue_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","SU_Conductivity_1","SU_CorrVolumeFlow_1","PFS_LimitCheckSelector_1","SU_MassFlow_1","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1","SU_UserCorrVolumeFactor_1","SU_UserCorrVolumeFlowPerDayFact_1","SU_UserCorrVolumeFlowPerDayOff_1","SU_UserCorrVolumeFlowPerHourFact_1","SU_UserCorrVolumeFlowPerHourOff_1","SU_UserCorrVolumeFlowPerMinuteFact_1","SU_UserCorrVolumeFlowPerMinuteOff_1","SU_UserCorrVolumeFlowPerSecondFact_1","SU_UserCorrVolumeFlowPerSecondOff_1","SU_UserCorrVolumeOffset_1","SU_UserMassFactor_1","SU_UserMassFlowPerDayFactor_1","SU_UserMassFlowPerDayOffset_1","SU_UserMassFlowPerHourFactor_1","SU_UserMassFlowPerHourOffset_1","SU_UserMassFlowPerMinuteFactor_1","SU_UserMassFlowPerMinuteOffset_1","SU_UserMassFlowPerSecondFactor_1","SU_UserMassFlowPerSecondOffset_1","SU_UserMassOffset_1","SU_UserVolumeFactor_1","SU_UserVolumeFlowPerDayFactor_1","SU_UserVolumeFlowPerDayOffset_1","SU_UserVolumeFlowPerHourFactor_1","SU_UserVolumeFlowPerHourOffset_1","SU_UserVolumeFlowPerMinuteFactor_1","SU_UserVolumeFlowPerMinuteOffset_1","SU_UserVolumeFlowPerSecondFactor_1","SU_UserVolumeFlowPerSecondOffset_1","SU_UserVolumeOffset_1","SU_Temperature_1","TIC_TotUnit_1","TIC_TotUnit_2","TIC_TotUnit_3","SU_VolumeFlow_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "SwitchOffValue", "aff502fe-f8dd-87a4-b2d7-beecdece3a71", "Switch-off value", "Previous: AusschaltPunkt, Der Ausschaltpunkt ist der (Grenz-)Wert für das Umschalten des Statusausgangs"),
        		new ConstantHelpAttribute("DeviceModelResources", "SwitchOffValue_TT", "c1f606fd-d7cc-94a1-b9e1-f3d2db8baadd", "Enter measured value for the switch-off point ", "Previous: AusschaltPunkt, Der Ausschaltpunkt ist der (Grenz-)Wert für das Umschalten des Statusausgangs"),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the diagnostic behavior assigned to the switch output. Its dependencies
        /// match those of the other two state parameters, and it is validated against
        /// MessageSelector_ENUM16 through EDDEnumValidationRule.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_MessageSelector_1_Attrs() {
        	// Only the enumeration type, the default literal, the HART number and the texts set
        	// this array apart from PFS_StateValueSelector_1_Attrs. It has no refresh list.
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(417),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_MessageSelector_1_1.html"),
        		new ConstantU16DefaultAttribute((UInt16)(32901)),
        		new ConstantEDDEnumeratedListAttribute(typeof(MessageSelector_ENUM16)),
        		new ConstraintAttribute(typeof(EDDEnumValidationRule)), 
        		new DependencyAttribute(typeof(PFS_MessageSelector_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "AssignDiagnosticClass", "25d6cdfc-f3f0-b4b6-dbf3-85be9ae8d903", "Assign diagnostic behavior", "Message selector"),
        		new ConstantHelpAttribute("DeviceModelResources", "AssignDiagnosticBehaviorSwitchOutput_TT", "6086764c-6263-1b2e-3ef7-3b025f484a61", "Select diagnostic behavior for switch output", "Message selector"),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the minimum frequency in hertz. Like the damping mapping, it depends on
        /// PFS_FrequencyInputSelector_1 as well as on the operating mode and the locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_FrequencyMinFrequency_1_Attrs() {
        	// The default 0 sits at the lower end of the 0 to 10000 range. The "6.0f" format shows
        	// no decimals, so the default appears as "     0" in a six-character field. Values
        	// outside the range are handled by FloatMinMaxRule with the 1E-05F argument.
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(393),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_FrequencyMinFrequency_1_1.html"),
        		new ConstantFloatDefaultAttribute(0f), new ConstantRangeAttribute(0f, 10000f),
        		new ConstantEDDEditDisplayFormatAttribute("6.0f"), new ConstantUnitAttribute("DeviceModelResources", "Hertz_Hz", "b0e3f29f-8e5d-3a4a-737c-756a7784685e", "Hz", "UNIT"),
        		new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F), 
        		new DependencyAttribute(typeof(PFS_FrequencyMinFrequency_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","PFS_FrequencyInputSelector_1","PFS_OperatingMode_1","STD_LockingState_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "MinimumValueFrequencyRange", "e9496043-7361-fe12-2a56-2240ebcfd8f5", "Minimum frequency value", "Previous: AnfangsFrequenz, Mit dem Parameter wird für den Frequenzausgang eine Anfangsfrequenz festgelegt."),
        		new ConstantHelpAttribute("DeviceModelResources", "MinimumFrequencyValue_TT", "1d364676-6d30-0f0c-0eee-dadbece9d6c1", "Enter minimum frequency", "Previous: AnfangsFrequenz, Mit dem Parameter wird für den Frequenzausgang eine Anfangsfrequenz festgelegt."),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the device status assigned to the switch output. It is validated against
        /// StateValueSelector_ENUM16 and has the same dependency list as the failure mode and
        /// message selector.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_StateValueSelector_1_Attrs() {
        	// There is no RefreshParametersAttribute, so choosing another status names no other
        	// parameter to refresh.
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(420),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_StateValueSelector_1_1.html"),
        		new ConstantU16DefaultAttribute((UInt16)(32896)),
        		new ConstantEDDEnumeratedListAttribute(typeof(StateValueSelector_ENUM16)),
        		new ConstraintAttribute(typeof(EDDEnumValidationRule)), 
        		new DependencyAttribute(typeof(PFS_StateValueSelector_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "AssignStatus", "b9f403f3-eede-b29e-cd0a-d37d633b6856", "Assign status", "PFS-State: Selector for mode state value."),
        		new ConstantHelpAttribute("DeviceModelResources", "AssignStatus_TT", "c0f7faf3-d8f7-8ebc-ebf6-e3ab9c5a3b93", "Select device status for switch output", "PFS-State: Selector for mode state value."),
        		new UserLevelAttribute(1, 2) };
        }
        
        /// <summary>
        /// Attributes for the process variable that drives the frequency output. Both
        /// PFS_FrequencyMinFrequency_1 and PFS_MapDampingFreqOutput_1 list this parameter as a
        /// dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_FrequencyInputSelector_1_Attrs() {
        	// A change here refreshes PFS_FrequencyMaxValue_1 and PFS_FrequencyMinValue_1, not
        	// PFS_FrequencyMinFrequency_1, even though the latter depends on this selector. The
        	// default is a UInt16 literal checked against FrequencyInputSelector_ENUM16. Like the
        	// other enumerated parameters here, the array ends with UserLevelAttribute(1, 2),
        	// which all seven arrays share.
        	return new DataObjectDecoratorAttributeBase[]{
        		new CommunicationConfigHARTAttribute(389),
        		new NotVisibleAttribute(), new ConstantHelpLinkAttribute("PFS_FrequencyInputSelector_1_1.html"),
        		new ConstantU16DefaultAttribute((UInt16)(33004)),
        		new ConstantEDDEnumeratedListAttribute(typeof(FrequencyInputSelector_ENUM16)),
        		new ConstraintAttribute(typeof(EDDEnumValidationRule)), 
        		new DependencyAttribute(typeof(PFS_FrequencyInputSelector_1_GlobalDep), new String[]{
        		"$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","STD_LockingState_1"}), new RefreshParametersAttribute(new String[]{
        		"PFS_FrequencyMaxValue_1","PFS_FrequencyMinValue_1"}), new DatasetAffinityAttribute(UploadDownloadDatasetTypeEnum.Parameter, _String_UpDownloadDatasetParameter), new ConstantLabelAttribute("DeviceModelResources", "AssignFrequencyOutput", "16234c27-837a-2628-b7cb-c2d3dcf0ed05", "Assign frequency output", "Previous: ZuordnungFrequenz, Zuordung der führenden Messgrösse.Die Liste wird gerätespezifisch gefüllt!"),
        		new ConstantHelpAttribute("DeviceModelResources", "AssignFrequencyOutput_TT", "ee412e88-746b-1806-023a-dad0fddfe9ef", "Select process variable for frequency output", "Previous: ZuordnungFrequenz, Zuordung der führenden Messgrösse.Die Liste wird gerätespezifisch gefüllt!"),
        		new UserLevelAttribute(1, 2) };
        }
    }
}
