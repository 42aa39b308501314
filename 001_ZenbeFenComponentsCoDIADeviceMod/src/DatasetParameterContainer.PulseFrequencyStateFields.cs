/*
 * Declares seven output parameters for pulse, frequency and state as fields of a partial container
 * class. Each field is an EDD data object whose behaviour is set only by attributes, so nothing
 * here runs; whatever reads the container has to interpret that metadata. Every field has a HART
 * communication value, is marked not visible, and has user level 1 and 2. Every field also names
 * its own global dependency type, whose inputs start with the active pulse-frequency-state
 * instance path and always include PFS_OperatingMode_1 and STD_LockingState_1. Enumerated fields
 * pair a 16-bit default with an enum list checked by EDDEnumValidationRule, while float fields use
 * FloatMinMaxRule with 0.00001 as its extra argument.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
    {
        /// <summary>
        /// Default 33268 is the same raw value that PFS_FrequencyFailsafeMode_1 uses, but here it
        /// is matched against PFailsafeMode_ENUM16 rather than FFailsafeMode_ENUM16. Whether it is
        /// a valid entry therefore depends on each list separately. Alongside the shared operating
        /// mode and locking state inputs, the dependency also reads PFS_PulseInputSelector_1.
        /// </summary>
        [CommunicationConfigHART(0x0190)]
        [NotVisible]
        [ConstantHelpLink("PFS_PulseFailsafeMode_1_1.html")]
        [ConstantU16Default(33268)]
        [ConstantEDDEnumeratedList(typeof(PFailsafeMode_ENUM16))]
        [Constraint(typeof(EDDEnumValidationRule))]
        [Dependency(typeof(PFS_PulseFailsafeMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "PFS_PulseInputSelector_1", "STD_LockingState_1")]
        [DatasetAffinity(easDatasetType.Parameter, _String_UpDownloadDatasetParameter)]
        [ConstantLabel("DeviceModelResources", "FailureMode", "afea060d-f3d9-a689-ca84-536b40684f66", "Failure mode", "Previous: Fehlerverhalten,Das Fehlerverhalten definiert das Verhalten des Impulsausgangs beim Auftreten einer Statusmeldung welche auf den Impulsausgang wirken soll.")]
        [ConstantHelp("DeviceModelResources", "FailureModeOutputs_TT", "0b4f14f8-d3eb-79b9-b5eb-e6a4eab5bee8", "Define output behavior in alarm condition", "Previous: Fehlerverhalten,Das Fehlerverhalten definiert das Verhalten des Impulsausgangs beim Auftreten einer Statusmeldung welche auf den Impulsausgang wirken soll.")]
        [UserLevel(1, 2)]
        public EDDEnumerated16DataObject PFS_PulseFailsafeMode_1;

        /// <summary>
        /// This is the only field of the seven without DatasetAffinity, so it is not tagged for the
        /// up/download parameter dataset. Instead, RefreshParameters names five parameters: itself,
        /// the pulse simulation value, the frequency simulation mode and value, and the state
        /// simulation mode. They are listed as parameters to refresh together with this one.
        /// </summary>
        [CommunicationConfigHART(0x0194)]
        [NotVisible]
        [ConstantHelpLink("PFS_PulseSimulationMode_1_1.html")]
        [ConstantU16Default(33004)]
        [ConstantEDDEnumeratedList(typeof(PulseSimulationMode_ENUM16))]
        [Constraint(typeof(EDDEnumValidationRule))]
        [Dependency(typeof(PFS_PulseSimulationMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "STD_LockingState_1")]
        [RefreshParameters("PFS_FrequencySimulationMode_1", "PFS_FrequencySimulationValue_1", "PFS_PulseSimulationMode_1", "PFS_PulseSimulationValue_1", "PFS_StateSimulationMode_1")]
        [ConstantLabel("DeviceModelResources", "PulseSimulation_1", "cff70607-f3ed-a4b4-d9d9-bee4ddd7a8d0", "Pulse simulation 1", "Aktivierung der Simulation des Impulsausgangs")]
        [ConstantHelp("DeviceModelResources", "PulseOutputSimulation_TT", "38647d67-434a-00c3-c4f4-cad1e2a1c2d9", "Set and switch off the pulse output simulation", "Aktivierung der Simulation des Impulsausgangs")]
        [UserLevel(1, 2)]
        public EDDEnumerated16DataObject PFS_PulseSimulationMode_1;

        /// <summary>
        /// Default, range and unit are all declared dynamic here, while the other float field
        /// declares constant ones. The range spans float.MinValue to float.MaxValue, so any finite
        /// float passes the range itself. The dependency inputs cover the frequency input selector,
        /// the mass flow, volume flow, corrected volume flow, temperature and conductivity unit
        /// parameters, and a user factor and offset pair for each per-second to per-day flow unit.
        /// A change to any of them feeds this field's dependency type.
        /// </summary>
        [CommunicationConfigHART(0x018a)]
        [NotVisible]
        [ConstantHelpLink("PFS_FrequencyMinValue_1_1.html")]
        [DynamicFloatDefault(0.0f)]
        [DynamicRange(float.MinValue, float.MaxValue)]
        [ConstantEDDEditDisplayFormat("6.4f")]
        [Constraint(typeof(FloatMinMaxRule), 0.00001f)]
        [DynamicUnit("DeviceModelResources", "_unit", "7c98acc2-9572-5328-73ab-716e7a2f1148", "unit", "UNIT")]
        [Dependency(typeof(PFS_FrequencyMinValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "PFS_FrequencyInputSelector_1", "SU_MassFlow_1", "PFS_OperatingMode_1", "STD_LockingState_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_Temperature_1", "SU_VolumeFlow_1")]
        [DatasetAffinity(easDatasetType.Parameter, _String_UpDownloadDatasetParameter)]
        [ConstantLabel("DeviceModelResources", "MinimumValueMeasuringRange", "2b50723c-6559-f00b-d7fa-96cd9ad9db00", "Measuring value at minimum frequency", "Previous: Wert_fmin, Der Wert-fmin stellt den Wert der Führungsgröße dar, bei dem die minimale Frequenz (Anfangsfrequenz) ausgegeben wird.")]
        [ConstantHelp("DeviceModelResources", "MeasuringValueAtMinimumFrequency_TT", "21756372-4347-e424-5947-43d161052c51", "Enter measured value for minmum frequency", "Previous: Wert_fmin, Der Wert-fmin stellt den Wert der Führungsgröße dar, bei dem die minimale Frequenz (Anfangsfrequenz) ausgegeben wird.")]
        [UserLevel(1, 2)]
        public EDDFloatDataObject PFS_FrequencyMinValue_1;

        /// <summary>
        /// This is a fixed 0 to 100 second range with a default of 0. With the printf-style format
        /// 6.1f, an entry of 12.34 is shown as 12.3 padded to width 6. The dependency adds
        /// PFS_StateMode_1 to the shared inputs. PFS_LimitCheckSelector_1 has the same extra input,
        /// so both react to the same state mode.
        /// </summary>
        [CommunicationConfigHART(0x019c)]
        [NotVisible]
        [ConstantHelpLink("PFS_StateSwitchOffDelay_1_1.html")]
        [ConstantFloatDefault(0.0f)]
        [ConstantRange(0.0f, 100.0f)]
        [ConstantEDDEditDisplayFormat("6.1f")]
        [ConstantUnit("DeviceModelResources", "Second_s", "57968e9e-6f7d-2e29-6780-7371762c56a9", "s", "UNIT")]
        [Constraint(typeof(FloatMinMaxRule), 0.00001f)]
        [Dependency(typeof(PFS_StateSwitchOffDelay_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "PFS_StateMode_1", "STD_LockingState_1")]
        [DatasetAffinity(easDatasetType.Parameter, _String_UpDownloadDatasetParameter)]
        [ConstantLabel("DeviceModelResources", "SwitchOffDelay", "aff502fe-f8dd-87a4-a0c9-c2d8dee23a71", "Switch-off delay", "Previous: AusschaltVerzoegerung, Die Ausschaltverzögerung ist eine Zeitangabe in Sekunden, welche den Ausschaltvorgang des Statusausgangs verzögert.")]
        [ConstantHelp("DeviceModelResources", "SwitchOffDelay_TT", "c1f606fd-d7cc-948f-abe5-dfd2ef8baadd", "Define delay for the switch-off of status output", "Previous: AusschaltVerzoegerung, Die Ausschaltverzögerung ist eine Zeitangabe in Sekunden, welche den Ausschaltvorgang des Statusausgangs verzögert.")]
        [UserLevel(1, 2)]
        public EDDFloatDataObject PFS_StateSwitchOffDelay_1;

        /// <summary>
        /// This is the frequency counterpart of PFS_PulseFailsafeMode_1. Its dependency reads
        /// PFS_FrequencyInputSelector_1 instead of the pulse input selector. It reuses the
        /// FailureMode label key and FailureModeOutputs_TT help key with its own GUIDs, so both
        /// fields show the same label text while remaining separate resource entries.
        /// </summary>
        [CommunicationConfigHART(0x0183)]
        [NotVisible]
        [ConstantHelpLink("PFS_FrequencyFailsafeMode_1_1.html")]
        [ConstantU16Default(33268)]
        [ConstantEDDEnumeratedList(typeof(FFailsafeMode_ENUM16))]
        [Constraint(typeof(EDDEnumValidationRule))]
        [Dependency(typeof(PFS_FrequencyFailsafeMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1", "STD_LockingState_1")]
        [DatasetAffinity(easDatasetType.Parameter, _String_UpDownloadDatasetParameter)]
        [ConstantLabel("DeviceModelResources", "FailureMode", "84d7e3ce-f7fb-b3bd-bcd3-b8badc6b7e83", "Failure mode", "Previous: Fehlerverhalten,Das Fehlerverhalten definiert das Verhalten des Impulsausgangs beim Auftreten einer Statusmeldung welche auf den Impulsausgang wirken soll.")]
        [ConstantHelp("DeviceModelResources", "FailureModeOutputs_TT", "194d495c-4a4d-adab-b5db-c1d0c7e5dcce", "Define output behavior in alarm condition", "Previous: Fehlerverhalten,Das Fehlerverhalten definiert das Verhalten des Impulsausgangs beim Auftreten einer Statusmeldung welche auf den Impulsausgang wirken soll.")]
        [UserLevel(1, 2)]
        public EDDEnumerated16DataObject PFS_FrequencyFailsafeMode_1;

        /// <summary>
        /// RefreshParameters ties this selector to PFS_StateSwitchOffValue_1 and
        /// PFS_StateSwitchOnValue_1. Those two parameters are listed for refresh together with the
        /// selected limit variable. Its default is raw value 33122 from LimitCheckSelector_ENUM16.
        /// </summary>
        [CommunicationConfigHART(0x01a2)]
        [NotVisible]
        [ConstantHelpLink("PFS_LimitCheckSelector_1_1.html")]
        [ConstantU16Default(33122)]
        [ConstantEDDEnumeratedList(typeof(LimitCheckSelector_ENUM16))]
        [Constraint(typeof(EDDEnumValidationRule))]
        [Dependency(typeof(PFS_LimitCheckSelector_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "PFS_StateMode_1", "STD_LockingState_1")]
        [RefreshParameters("PFS_StateSwitchOffValue_1", "PFS_StateSwitchOnValue_1")]
        [DatasetAffinity(easDatasetType.Parameter, _String_UpDownloadDatasetParameter)]
        [ConstantLabel("DeviceModelResources", "AssignLimit", "c0edf0f9-eed7-a7aa-c209-59726f307743", "Assign limit ", "PFS-State: Selector for mode limit check.")]
        [ConstantHelp("DeviceModelResources", "AssignLimit_TT", "b9e501f3-d1ec-9ab1-eadb-cdb73d69289a", "Select process variable for limit function", "PFS-State: Selector for mode limit check.")]
        [UserLevel(1, 2)]
        public EDDEnumerated16DataObject PFS_LimitCheckSelector_1;

        /// <summary>
        /// This is the only field here with a label but no ConstantHelp tooltip. Like the frequency
        /// failsafe mode, its dependency reads PFS_FrequencyInputSelector_1 together with the
        /// shared operating mode and locking state inputs. The default is raw value 33106 from
        /// FFMeasuringMode_ENUM16.
        /// </summary>
        [CommunicationConfigHART(0x0188)]
        [NotVisible]
        [ConstantHelpLink("PFS_FrequencyMeasuringMode_1_1.html")]
        [ConstantU16Default(33106)]
        [ConstantEDDEnumeratedList(typeof(FFMeasuringMode_ENUM16))]
        [Constraint(typeof(EDDEnumValidationRule))]
        [Dependency(typeof(PFS_FrequencyMeasuringMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1", "STD_LockingState_1")]
        [DatasetAffinity(easDatasetType.Parameter, _String_UpDownloadDatasetParameter)]
        [ConstantLabel("DeviceModelResources", "MeasuringMode", "b2a9fcc1-f7e8-b8c2-daf2-c0d7a2e5e1ee", "Measuring mode", "In dieser Funktion wird der Messmodus für den Frequenzausgang bestimmt.Der Messmodus bestimmt ob positive / negative / positive und negative / pulsierende Messgrössen berücksichtigt werden")]
        [UserLevel(1, 2)]
        public EDDEnumerated16DataObject PFS_FrequencyMeasuringMode_1;
    }
}
