/*
 * Describes seven parameters of the pulse, frequency and state output, one per method, each as an
 * array of decorator attributes. The attributes cover communication settings, visibility, help
 * link, default, value list or range, display format, unit, validation rule, dependency type with
 * the names it watches, refresh list, dataset affinity, label, help text and user level. Every
 * method is private, static and takes no arguments, and each call builds a new array, so no caller
 * shares or mutates another caller's attribute instances. Every dependency list starts with the
 * same path to PulseFrequencyState_ActInstance before the plain parameter names.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA.Services;
    using global::CoDIA.Infrastructure;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    
    /// <summary>
    /// Data object layer
    /// </summary>
    public partial class DatasetParameterContainer : DataObjectContainerBase {
        /// <summary>
        /// Output frequency reading, the only method here that uses DeviceReadableWritableAttribute
        /// (with true, false) and UserLevelValidityAttribute in place of UserLevelAttribute. It has
        /// no help text, no refresh list, no dataset affinity and no range attribute. Its
        /// dependency type watches only the operating mode besides the instance path, not the
        /// locking state that most of the other parameters in this file list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_FrequencyOutValue_1_Attrs() {
            // The "6.3f" format shows three decimal places, and the unit is fixed to hertz through
            // the resource key. The label's last string is a German note kept beside the English
            // text. FloatMinMaxRule is the validation rule for this and the other two float
            // parameters in this file, each with the same 0.00001F argument.
            return new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(395, true),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_FrequencyOutValue_1_1.html"),
                    new ConstantFloatDefaultAttribute(default(float)),
                    new ConstantEDDEditDisplayFormatAttribute("6.3f"),
                    new ConstantUnitAttribute("DeviceModelResources", "Hertz_Hz", "519b7aab-946d-2951-776c-6f2d7353832d", "Hz", "UNIT"),
                    new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                    new DependencyAttribute(typeof(PFS_FrequencyOutValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "OutputFrequency_1", "c7e813ea-e80d-8daa-d7fa-b7cbb2c59999", "Output frequency 1", "Previous: IstwertFrequenz, Anzeige des aktuell rechnerisch ermittelten Istwerts der Ausgangsfrequenz."),
                    new UserLevelValidityAttribute(1),
                    };
        }

        /// <summary>
        /// Measured value at maximum frequency, the only parameter here whose default, range and
        /// unit use the Dynamic attribute variants rather than the Constant ones. Its range starts
        /// at the full float span, float.MinValue to float.MaxValue. Its dependency list is the
        /// longest in the file: it names the frequency input selector, operating mode and locking
        /// state, plus the SU_ quantities (conductivity, temperature, mass, volume and corrected
        /// volume flow) and their user factor and offset parameters for each of second, minute,
        /// hour and day.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_FrequencyMaxValue_1_Attrs() {
            // The "6.4f" format shows four decimal places, one more than the output frequency
            // reading. DatasetAffinityAttribute with 3 and the shared upload/download dataset name
            // is set on four parameters in this file: this one, the pulse input selector, the
            // pulse measuring mode and the output inversion, and not on any simulation parameter.
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(391),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_FrequencyMaxValue_1_1.html"),
                    new DynamicFloatDefaultAttribute(default(float)),
                    new DynamicRangeAttribute(float.MinValue, float.MaxValue),
                    new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                    new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                    new DynamicUnitAttribute("DeviceModelResources", "_unit", "8698acc2-9572-5328-73ab-716e7a2f1140", "unit", "UNIT"),
                    new DependencyAttribute(typeof(PFS_FrequencyMaxValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "PFS_FrequencyInputSelector_1", "SU_MassFlow_1", "PFS_OperatingMode_1", "STD_LockingState_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_Temperature_1", "SU_VolumeFlow_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "MaximumValueMeasuringRange", "3550723c-5d63-f00b-d7fa-96cd9ad9dbf7", "Measuring value at maximum frequency", "Previous: Wert_fmax, Der Wert-fmax stellt den Wert der Führungsgröße dar, bei dem die maximale Frequenz (Endfrequenz) ausgegeben wird."),
                    new ConstantHelpAttribute("DeviceModelResources", "MeasuringValueMeasuringRange_TT", "2a715c64-5936-ed1a-4941-29ced8b9e104", "Enter measured value for maximum frequency", "Previous: Wert_fmax, Der Wert-fmax stellt den Wert der Führungsgröße dar, bei dem die maximale Frequenz (Endfrequenz) ausgegeben wird."),
                    new UserLevelAttribute(1, 2),
                    };
        }

        /// <summary>
        /// Frequency value used while frequency simulation is on. Unlike the measured-value
        /// parameter, its range is constant, from default(float), which is 0, to 12500, in fixed
        /// hertz. The "6.0f" format shows no decimal places. Its dependency list names
        /// PFS_FrequencySimulationMode_1, the simulation switch defined further down, along with
        /// operating mode and locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_FrequencySimulationValue_1_Attrs() {
            // The refresh list here names the same five parameters, in the same order, as the
            // lists on the state and frequency simulation switches, and it includes this parameter
            // itself. Any of the three therefore names the whole simulation group, so keep the
            // three lists in step when one changes.
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(397),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_FrequencySimulationValue_1_1.html"),
                    new ConstantFloatDefaultAttribute(default(float)),
                    new ConstantRangeAttribute(default(float), 12500F),
                    new ConstantEDDEditDisplayFormatAttribute("6.0f"),
                    new ConstantUnitAttribute("DeviceModelResources", "Hertz_Hz", "b6faaffe-d507-3446-7670-7f6a6a6c75a2", "Hz", "UNIT"),
                    new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                    new DependencyAttribute(typeof(PFS_FrequencySimulationValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencySimulationMode_1", "PFS_OperatingMode_1", "STD_LockingState_1"),
                    new RefreshParametersAttribute("PFS_FrequencySimulationMode_1", "PFS_FrequencySimulationValue_1", "PFS_PulseSimulationMode_1", "PFS_PulseSimulationValue_1", "PFS_StateSimulationMode_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "SimulationValueFrequency_1", "2a4a7211-3c59-1623-4266-1d50592c1ae6", "Frequency value 1", "Previous: WertSimulationFrequenz,Der Parameter bestimmt die Frequenz, die bei aktiver Simulation auf dem Frequenzausgang ausgegeben wird."),
                    new ConstantHelpAttribute("DeviceModelResources", "FrequencyOutputValue_TT", "1a672751-356b-0f1d-4b2a-42cde3bbea17", "Enter the frequency value for the simulation", "Previous: WertSimulationFrequenz,Der Parameter bestimmt die Frequenz, die bei aktiver Simulation auf dem Frequenzausgang ausgegeben wird."),
                    new UserLevelAttribute(1, 2),
                    };
        }

        /// <summary>
        /// Pulse output assignment, an enumerated U16 parameter validated by EDDEnumValidationRule
        /// against PulseInputSelector_ENUM16. Its default 33004 is the same number used by the two
        /// simulation switches, although those are checked against OffOn_ENUM16 instead.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_PulseInputSelector_1_Attrs() {
            // The refresh list names only PFS_PulseValue_1. The pulse measuring mode below lists
            // this selector among its dependencies, so the selector is linked both to a value it
            // refreshes and to a parameter that depends on it.
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(401),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_PulseInputSelector_1_1.html"),
                    new ConstantU16DefaultAttribute(33004),
                    new ConstantEDDEnumeratedListAttribute(typeof(PulseInputSelector_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(PFS_PulseInputSelector_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "STD_LockingState_1"),
                    new RefreshParametersAttribute("PFS_PulseValue_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "AssignPulseOutputX", "1ff80303-eedb-b3a9-ccf9-acf3e2aaddbd", "Assign pulse output", "Zuordung der führenden Messgrösse.Die Liste wird gerätespezifisch gefüllt!"),
                    new ConstantHelpAttribute("DeviceModelResources", "AssignPulseOutput_TT", "194c0af3-d5f8-99bb-dbcf-fad6b7cfa200", "Select process variable for pulse output", "Zuordung der führenden Messgrösse.Die Liste wird gerätespezifisch gefüllt!"),
                    new UserLevelAttribute(1, 2),
                    };
        }

        /// <summary>
        /// State output simulation switch, validated against OffOn_ENUM16 with the default 33004.
        /// It has the same dependency inputs as the frequency simulation switch: the instance path,
        /// operating mode and locking state, each through its own dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_StateSimulationMode_1_Attrs() {
            // This carries the shared five-name refresh list of the simulation group, as the
            // frequency simulation switch and value do. It has no dataset affinity, as none of the
            // simulation parameters here have one.
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(410),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_StateSimulationMode_1_1.html"),
                    new ConstantU16DefaultAttribute(33004),
                    new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(PFS_StateSimulationMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "STD_LockingState_1"),
                    new RefreshParametersAttribute("PFS_FrequencySimulationMode_1", "PFS_FrequencySimulationValue_1", "PFS_PulseSimulationMode_1", "PFS_PulseSimulationValue_1", "PFS_StateSimulationMode_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "SwitchOutputSimulation_1", "0e5b7771-6171-e9ed-d8dd-d5e3bcd2a7e6", "Switch output simulation 1", "Previous: SimulationSchaltpunkt,Aktivierung der Simulation des Statusausgangs."),
                    new ConstantHelpAttribute("DeviceModelResources", "SwitchOutputSimulation_TT", "276c7866-6b2f-011c-bff8-eab0df99cbe7", "Switch the simulation of the switch output on and off", "Previous: SimulationSchaltpunkt,Aktivierung der Simulation des Statusausgangs."),
                    new UserLevelAttribute(1, 2),
                    };
        }

        /// <summary>
        /// Pulse measuring mode, validated against PFMeasuringMode_ENUM16 with the default 33106,
        /// the only default of that number in this file. It is one of two parameters here whose
        /// dependency list names another parameter defined in this file, PFS_PulseInputSelector_1;
        /// the other is the frequency simulation value, which names the frequency simulation
        /// switch.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_PulseMeasuringMode_1_Attrs() {
            // It has no refresh list, unlike the pulse input selector and the three simulation
            // parameters. The label and help text keep the same German note as their last
            // argument.
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(402),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_PulseMeasuringMode_1_1.html"),
                    new ConstantU16DefaultAttribute(33106),
                    new ConstantEDDEnumeratedListAttribute(typeof(PFMeasuringMode_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(PFS_PulseMeasuringMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "PFS_PulseInputSelector_1", "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "MeasuringMode", "afd70b12-12f8-aea6-90fe-b6d66e3a6859", "Measuring mode", "In dieser Funktion wird der Messmodus für den Impulsausgang bestimmt.Der Messmodus bestimmt ob positive / negative / pulsierende Messgrössen berücksichtigt werden"),
                    new ConstantHelpAttribute("DeviceModelResources", "MeasuringModePulse_TT", "03546d17-f2f3-967f-e0d9-ddb2bcc6b1ee", "Select measuring mode for pulse output", "In dieser Funktion wird der Messmodus für den Impulsausgang bestimmt.Der Messmodus bestimmt ob positive / negative / pulsierende Messgrössen berücksichtigt werden"),
                    new UserLevelAttribute(1, 2),
                    };
        }

        /// <summary>
        /// Frequency simulation switch, an OffOn_ENUM16 parameter with the default 33004. The
        /// frequency simulation value lists this switch among its dependencies, and this switch's
        /// refresh list names that value, so the two are linked in both directions.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_FrequencySimulationMode_1_Attrs() {
            // Apart from its communication number, help link, label and help resources and its own
            // dependency type, this array matches the state simulation switch's array entry for
            // entry. A change to one switch's rules is likely to be wanted on the other.
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(396),
                    new NotVisibleAttribute(),
                    new ConstantHelpLinkAttribute("PFS_FrequencySimulationMode_1_1.html"),
                    new ConstantU16DefaultAttribute(33004),
                    new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(PFS_FrequencySimulationMode_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "STD_LockingState_1"),
                    new RefreshParametersAttribute("PFS_FrequencySimulationMode_1", "PFS_FrequencySimulationValue_1", "PFS_PulseSimulationMode_1", "PFS_PulseSimulationValue_1", "PFS_StateSimulationMode_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "SimulationFrequency_1", "1e49443f-5860-2e19-f4f5-c1e1e5c2cefa", "Frequency simulation 1", "Previous: SimulationFrequenz, Aktivierung der Simulation des Frequenzausgangs"),
                    new ConstantHelpAttribute("DeviceModelResources", "FrequencyOutputSimulation_TT", "1938344b-6d67-121d-5048-525210443603", "Switch the simulation of the frequency output on and off", "Previous: SimulationFrequenz, Aktivierung der Simulation des Frequenzausgangs"),
                    new UserLevelAttribute(1, 2),
                    };
        }

        /// <summary>
        /// Output signal inversion, the only parameter in this file without NotVisibleAttribute.
        /// Its dependency list watches only the locking state besides the instance path, not the
        /// operating mode. It takes its values from NoYes_ENUM16 with the default 32979.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PFS_OutSignalInvert_1_Attrs() {
            // It takes part in the dataset through DatasetAffinityAttribute and has no refresh
            // list. Like most parameters here, its access is set by UserLevelAttribute(1, 2).
            return new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(399),
                    new ConstantHelpLinkAttribute("PFS_OutSignalInvert_1_1.html"),
                    new ConstantU16DefaultAttribute(32979),
                    new ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(PFS_OutSignalInvert_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance", "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "InvertOutputSignal", "c5eadfe5-100d-acbe-bde8-85d9c1c3838b", "Invert output signal", "Previous: Invertierung, Bestimmt, ob das Ausgangssignal invertiert ausgegeben wird."),
                    new ConstantHelpAttribute("DeviceModelResources", "InvertOutputSignal_TT", "b6d4ec15-07f1-aeac-caa8-e0b5d0d4c4f3", "Invert the output signal", "Previous: Invertierung, Bestimmt, ob das Ausgangssignal invertiert ausgegeben wird."),
                    new UserLevelAttribute(1, 2),
                    };
        }
    }
}
