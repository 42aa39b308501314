/*
 * Offers a fixed choice list for a diagnostic-code simulation setting: each choice pairs an
 * unsigned 32-bit code with localized display text. The nested enum names every allowed code, and
 * `GetList` turns each enum member into one `EnumListItem` of an `EnumItemsList` that it hands to
 * the caller through the `IEDDEnumerationListProvider` contract. The enum and the list must stay
 * in step. A code declared in the enum but left out of `GetList` is never offered as a choice. A
 * list entry needs a matching enum member to compile. The `SuppressMessage` attribute lets the
 * `DiagCodeSimulation_Off` member keep its type-name prefix without a CA1712 analyzer warning.
 */
using System.Diagnostics.CodeAnalysis;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{    
    /// <summary>
    /// Holds no fields and no state, so any instance gives the same result and instances can be
    /// created freely. Its only behaviour is `GetList`. The enum values are declared in the order
    /// of the three-digit labels in their summaries (004, 022, 043 … 990), not in numeric order of
    /// the values. Code that needs the values sorted must sort them itself. Because the enum's
    /// underlying type is `uint`, every value fits the unsigned 32-bit field it is cast to in
    /// `GetList` with no loss.
    /// </summary>
    public class DiagCodeSimulation_ENUM32 : IEDDEnumerationListProvider
    {
        #region Enumeration < DiagCodeSimulation_ENUM32 > - - - - - - - - - - - - - - - -
        /// <summary>
        /// enumeration values for DiagCodeSimulation_ENUM32
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1712:DoNotPrefixEnumValuesWithTypeName")]
        public enum DiagCodeSimulation_ENUM32_List : uint
        {
            /// <summary>
            /// Off
            /// </summary>
            DiagCodeSimulation_Off = 33004u,

            /// <summary>
            /// 004 Sensor
            /// </summary>
            NotCategorized_CoilResistance_1_go = 18677760u,

            /// <summary>
            /// 022 SensorTemperature
            /// </summary>
            NotCategorized_MeasTempCircOpen_1_go = 13959168u,

            /// <summary>
            /// 043 SensorShortcircuit
            /// </summary>
            NotCategorized_CoilBalance_1_go = 22216704u,

            /// <summary>
            /// 062 SensorConnection
            /// </summary>
            NotCategorized_CoilOpen_1_go = 18612224u,

            /// <summary>
            /// 082 DataStorage
            /// </summary>
            NotCategorized_MemoryHardwareErrorSensor_1_go = 15138816u,

            /// <summary>
            /// 083 MemoryContent
            /// </summary>
            NotCategorized_MemoryContentErrorSensor_1_go = 10485760u,

            /// <summary>
            /// 190 SpecialEventX
            /// </summary>
            NotCategorized_Reserved1_1_go = 15335424u,

            /// <summary>
            /// 201 DeviceFailure
            /// </summary>
            NotCategorized_UnknownError_1_go = 21692416u,

            /// <summary>
            /// 222 ElectronicDrift
            /// </summary>
            NotCategorized_ReferenceVoltage_1_go = 18415616u,

            /// <summary>
            /// 242 SoftwareIncompatible
            /// </summary>
            NotCategorized_IncompatibleSWConfiguration_1_go = 6750208u,

            /// <summary>
            /// 252 ModulesIncompatible
            /// </summary>
            NotCategorized_IncompatibleHWConfiguration_1_go = 7012352u,

            /// <summary>
            /// 261 ElectronicModules
            /// </summary>
            NotCategorized_IOMFailureCurrent_1_go = 9764864u,

            /// <summary>
            /// 262 ModuleConnection
            /// </summary>
            NotCategorized_ISMDiagCommunicationError_1_go = 21561344u,

            /// <summary>
            /// 270 MainElectronicFailure
            /// </summary>
            NotCategorized_ROMDefectOnMB_1_go = 8126464u,

            /// <summary>
            /// 271 MainElectronicFailure
            /// </summary>
            NotCategorized_RAMDefectOnMB_1_go = 8192000u,

            /// <summary>
            /// 272 MainElectronicFailure
            /// </summary>
            NotCategorized_InternalCriticalError_1_go = 7929856u,

            /// <summary>
            /// 273 MainElectronicFailure
            /// </summary>
            NotCategorized_MemoryHardwareError_1_go = 9961472u,

            /// <summary>
            /// 281 ElectronicInitialization
            /// </summary>
            NotCategorized_ElectronicInitialization_1_go = 3932160u,

            /// <summary>
            /// 283 MemoryContent
            /// </summary>
            NotCategorized_MemoryContentErrorDAT_1_go = 24051712u,

            /// <summary>
            /// 302 DeviceVerificationActive
            /// </summary>
            NotCategorized_VerificationActive_1_go = 32374784u,

            /// <summary>
            /// 311 ElectronicFailure
            /// </summary>
            NotCategorized_MemoryContentErrorPWD_1_go = 14745600u,

            /// <summary>
            /// 322 ElectronicDrift
            /// </summary>
            NotCategorized_ElectrodeAmplifierLinearity_1_go = 22478848u,

            /// <summary>
            /// 375 IOCommunication
            /// </summary>
            NotCategorized_IODiagCommunicationError_1_go = 17235968u,

            /// <summary>
            /// 382 DataStorage
            /// </summary>
            NotCategorized_MemoryHardwareErrorDAT_1_go = 23920640u,

            /// <summary>
            /// 383 MemoryContent
            /// </summary>
            NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_go = 23986176u,

            /// <summary>
            /// 390 SpecialEventX
            /// </summary>
            NotCategorized_Reserved2_1_go = 17956864u,

            /// <summary>
            /// 410 DataTransfer
            /// </summary>
            NotCategorized_LastParaDownloadNotSuccessful_1_go = 9109504u,

            /// <summary>
            /// 411 UpDownloadActive
            /// </summary>
            NotCategorized_ParaDownloadVerificationActive_1_go = 6815744u,

            /// <summary>
            /// 431 TrimX_1
            /// </summary>
            NotCategorized_Trim_1_go = 262144u,

            /// <summary>
            /// 437 ConfigurationIncompatible
            /// </summary>
            NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 6291456u,

            /// <summary>
            /// 438 Dataset
            /// </summary>
            NotCategorized_LastParaDownloadWithWarnings_1_go = 6946816u,

            /// <summary>
            /// 441 CurrentOutputXY_1
            /// </summary>
            NotCategorized_RangeCurrentOut_1_go = 10027008u,

            /// <summary>
            /// 442 FrequencyOutput
            /// </summary>
            NotCategorized_RangeFrequencyOut_1_go = 9043968u,

            /// <summary>
            /// 443 PulseOutput
            /// </summary>
            NotCategorized_RangePulseOut_1_go = 9175040u,

            /// <summary>
            /// 453 FlowOverride
            /// </summary>
            NotCategorized_PositiveZeroReturn_1_go = 9699328u,

            /// <summary>
            /// 484 SimulationFailureMode
            /// </summary>
            NotCategorized_SimulationFailsafe_1_go = 9437184u,

            /// <summary>
            /// 485 SimulationMeasuredV
            /// </summary>
            NotCategorized_SimulationFlow_1_go = 9633792u,

            /// <summary>
            /// 491 SimulationCurrentOutputX_1
            /// </summary>
            NotCategorized_SimulationCurrentOutput_1_go = 917504u,

            /// <summary>
            /// 492 SimulationFrequencyOutput
            /// </summary>
            NotCategorized_SimulationFrequencyOut_1_go = 9240576u,

            /// <summary>
            /// 493 SimulationPulseOutput
            /// </summary>
            NotCategorized_SimulationPulseOut_1_go = 9306112u,

            /// <summary>
            /// 494 SwitchOutputSimulation
            /// </summary>
            NotCategorized_SimulationStateOut_1_go = 9371648u,

            /// <summary>
            /// 495 SimulationDiagnosticEvent
            /// </summary>
            NotCategorized_DiagnosticSimulation_1_go = 22937600u,

            /// <summary>
            /// 500 ElectrodeXPotentialExceeded
            /// </summary>
            NotCategorized_Electrode1Potential_1_go = 22740992u,

            /// <summary>
            /// 530 ElectrodeCleaningIsRunning
            /// </summary>
            NotCategorized_ElectrodeCleaningCircuitry_1_go = 22675456u,

            /// <summary>
            /// 531 EmptyPipeDetection
            /// </summary>
            NotCategorized_EPDNotAdjusted_1_go = 23789568u,

            /// <summary>
            /// 537 Configuration
            /// </summary>
            NotCategorized_IPAddressConflict_1_go = 21626880u,

            /// <summary>
            /// 590 SpecialEventX
            /// </summary>
            NotCategorized_Reserved3_1_go = 19136512u,

            /// <summary>
            /// 803 CurrentLoopX
            /// </summary>
            NotCategorized_ReadBackCurrentIsWrongAlarm_1_go = 11337728u,

            /// <summary>
            /// 832 ElectronicTemperatureTooHigh
            /// </summary>
            NotCategorized_ElecTempTooHigh_1_go = 12779520u,

            /// <summary>
            /// 833 ElectronicTemperatureTooLow
            /// </summary>
            NotCategorized_ElecTempTooLow_1_go = 12648448u,

            /// <summary>
            /// 834 ProcessTemperatureTooHigh
            /// </summary>
            NotCategorized_FluidTempTooHigh_1_go = 12910592u,

            /// <summary>
            /// 835 ProcessTemperatureTooLow
            /// </summary>
            NotCategorized_FluidTempTooLow_1_go = 12976128u,

            /// <summary>
            /// 842 ProcessLimit
            /// </summary>
            NotCategorized_FlowMonitoring_1_go = 9502720u,

            /// <summary>
            /// 862 EmptyPipe
            /// </summary>
            NotCategorized_DensityMonitoring_1_go = 9568256u,

            /// <summary>
            /// 882 InputSignal
            /// </summary>
            NotCategorized_InputSignal_1_go = 3211264u,

            /// <summary>
            /// 937 EMCInfluence
            /// </summary>
            NotCategorized_CoilSymmetry_1_go = 22282240u,

            /// <summary>
            /// 938 EMCInfluence
            /// </summary>
            NotCategorized_CoilNotStable_1_go = 18546688u,

            /// <summary>
            /// 990 SpecialEventX
            /// </summary>
            NotCategorized_Reserved4_1_go = 19202048u,
        }
        #endregion
        
        /// <summary>
        /// Builds a new `EnumItemsList` on every call from a single array initializer, with no
        /// caching. The entries are `DiagCodeSimulation_Off` followed by one entry for each other
        /// enum member, in the order the enum declares them: 59 items in all. Each entry takes its
        /// numeric value from the enum member, never from a literal, so changing a value in the
        /// enum alone changes what the list carries. Any new code added to the enum also needs its
        /// own entry here, or it will not appear in the returned list.
        /// </summary>
        public EnumItemsList GetList()
        {
            // Each entry gets an integer, the enum value cast to `uint`, and `LocalizedString`
            // objects. The integers run 0, 0, 1, 2 … 57: `Off` and the first code (`004 Sensor`)
            // both take 0, and each later entry takes one more than the one before. `Off` carries
            // one `LocalizedString`, and every other entry carries two. In the first string, the
            // fourth argument is the code and name shown in the enum summary, such as "022
            // SensorTemperature". The second string's key ends in `_MI` and has its own numeric
            // prefix, which differs from the code; its text repeats the code. Both strings of an
            // entry share the same last argument. The resource set, key and identifier strings are
            // passed as they are, so editing one changes what the localization layer is asked for.
            EnumItemsList list = new EnumItemsList(new IEnumListItem[]{
                new EnumListItem(0, (uint)DiagCodeSimulation_ENUM32_List.DiagCodeSimulation_Off, new LocalizedString("DeviceModelResources", "Off", "b4cafcf3-e9c5-b271-889e-4c836a584e8c", "Off", "no description available")), 
                new EnumListItem(0, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_CoilResistance_1_go, new LocalizedString("DeviceModelResources", "004Sensor", "301d2335-787b-5926-2e7a-4c354d52e50a", "004 Sensor", "no description available"), new LocalizedString("DeviceModelResources", "285ChangeSensorContactService_MI", "cee10544-b239-ec00-defc-d4d4c37d8d61", "004 ChangeSensorContactService_MI", "no description available")), 
                new EnumListItem(1, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MeasTempCircOpen_1_go, new LocalizedString("DeviceModelResources", "022SensorTemperature", "8abf9a65-c5fc-fa9a-7bed-661c5d484187", "022 SensorTemperature", "This event is to be set if the tempertaure measurement circuit is open"), new LocalizedString("DeviceModelResources", "213ChangeModuleSensor_MI", "dac7ec0a-afe4-95bd-8bea-b98d765e3098", "022 ChangeModuleSensor_MI", "This event is to be set if the tempertaure measurement circuit is open")), 
                new EnumListItem(2, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_CoilBalance_1_go, new LocalizedString("DeviceModelResources", "043SensorShortcircuit", "9bc49562-ddd8-f131-477c-4b044a402678", "043 SensorShortcircuit", "no description available"), new LocalizedString("DeviceModelResources", "339CheckSensorCable_MI", "8278cdb8-70aa-976f-9cdb-ca61371c024c", "043 CheckSensorCable_MI", "no description available")), 
                new EnumListItem(3, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_CoilOpen_1_go, new LocalizedString("DeviceModelResources", "062SensorConnection", "71b91733-778f-9444-1089-38ec413c666d", "062 SensorConnection", "no description available"), new LocalizedString("DeviceModelResources", "284CheckSenorConnectionContactService_MI", "dbf13d35-bf2d-e911-121e-bdb8d98969a2", "062 CheckSenorConnectionContactService_MI", "no description available")), 
                new EnumListItem(4, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MemoryHardwareErrorSensor_1_go, new LocalizedString("DeviceModelResources", "082DataStorage", "758f9f77-e0e6-0f9c-97eb-c1728c975c79", "082 DataStorage", "no description available"), new LocalizedString("DeviceModelResources", "231CheckModuleConnectionContactService_MI", "7850dfa0-82a9-fd69-75b9-696828e0cff7", "082 CheckModuleConnectionContactService_MI", "no description available")), 
                new EnumListItem(5, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MemoryContentErrorSensor_1_go, new LocalizedString("DeviceModelResources", "083MemoryContent", "74bd8a9b-cdf3-29c7-5dfc-a667a6b5da49", "083 MemoryContent", "Memory content error on sensor eeprom. Only relevant for PCF."), new LocalizedString("DeviceModelResources", "160RestartDeviceAndContactEH_MI", "20186287-3c7d-24e5-f022-02f01f56b1f4", "083 RestartDeviceAndContactEH_MI", "Memory content error on sensor eeprom. Only relevant for PCF.")), 
                new EnumListItem(6, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_Reserved1_1_go, new LocalizedString("DeviceModelResources", "190SpecialEventX", "301d3217-837a-ab41-2e7c-e023133f5e6c", "190 SpecialEventX", "no description available"), new LocalizedString("DeviceModelResources", "234ContactService_MI", "5c3de1c5-c4de-a153-1a8b-4a64671cfbe6", "190 ContactService_MI", "no description available")), 
                new EnumListItem(7, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_UnknownError_1_go, new LocalizedString("DeviceModelResources", "201DeviceFailure", "a5c5aa2c-3c7d-893e-4c5a-402532454b42", "201 DeviceFailure", "There is an unkown error in the system."), new LocalizedString("DeviceModelResources", "331RestartDeviceAndContactEH_MI", "e6a21048-ed07-d8a8-ca0f-fe8a83314d67", "201 RestartDeviceAndContactEH_MI", "There is an unkown error in the system.")), 
                new EnumListItem(8, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ReferenceVoltage_1_go, new LocalizedString("DeviceModelResources", "222ElectronicDrift", "a7bf9b58-a9ee-218c-7b6e-151051416b78", "222 ElectronicDrift", "no description available"), new LocalizedString("DeviceModelResources", "281ChangeMainElectronics_MI", "d798104f-30e2-9caf-adf3-e0ccc54f3e63", "222 ChangeMainElectronics_MI", "no description available")), 
                new EnumListItem(9, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_IncompatibleSWConfiguration_1_go, new LocalizedString("DeviceModelResources", "242SoftwareIncompatible", "ea3808c5-4043-8a17-040c-9e91bc7f75be", "242 SoftwareIncompatible", "Mainboard SW and IPC Diagnose SW are not compatible"), new LocalizedString("DeviceModelResources", "103CheckSoftware_MI", "d39e1523-0c48-fa1f-bb08-e7c792607199", "242 CheckSoftware_MI", "Mainboard SW and IPC Diagnose SW are not compatible")), 
                new EnumListItem(10, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_IncompatibleHWConfiguration_1_go, new LocalizedString("DeviceModelResources", "252ModulesIncompatible", "e83bf8d8-3536-940e-9f01-a292a0a45fca", "252 ModulesIncompatible", "Mainboard HW and IPC Diagnose HW are not compatible (e.g. MB10_HART combined with PA_FF IO)"), new LocalizedString("DeviceModelResources", "107CheckChangeElectronicModules_MI", "27fd9f7e-98bd-6832-f870-4737e3c99704", "252 CheckChangeElectronicModules_MI", "Mainboard HW and IPC Diagnose HW are not compatible (e.g. MB10_HART combined with PA_FF IO)")), 
                new EnumListItem(11, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_IOMFailureCurrent_1_go, new LocalizedString("DeviceModelResources", "261ElectronicModules", "a8c9ac76-81a2-0e9e-a8be-a16b2c4c588b", "261 ElectronicModules", "This event is set, if the IO-Module detects an critical error an set the alarm current by itselfs."), new LocalizedString("DeviceModelResources", "149RestartDeviceAndCheckElectronics_MI", "35e2294b-3467-fef2-1f01-e40620afba17", "261 RestartDeviceAndCheckElectronics_MI", "This event is set, if the IO-Module detects an critical error an set the alarm current by itselfs.")), 
                new EnumListItem(12, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ISMDiagCommunicationError_1_go, new LocalizedString("DeviceModelResources", "262ModuleConnection", "fced0c68-cbc6-f9a1-a6a1-bb8889abbbf1", "262 ModuleConnection", "A communication error on ISM communication (communication between Proline 3 CPUmodem and ISM module) is detected."), new LocalizedString("DeviceModelResources", "329CheckModuleConnectionChangeMainElectronics_MI", "8a870fae-8eda-6273-a6da-6c6d2a1d3013", "262 CheckModuleConnectionChangeMainElectronics_MI", "A communication error on ISM communication (communication between Proline 3 CPUmodem and ISM module) is detected.")), 
                new EnumListItem(13, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ROMDefectOnMB_1_go, new LocalizedString("DeviceModelResources", "270MainElectronicFailure", "74baa886-af6b-fb7e-9aed-bf4757242878", "270 MainElectronicFailure", "The code on the CPU modem failed a CRC check. Access to program and constant data possibly corrupted."), new LocalizedString("DeviceModelResources", "124ChangeMainElectronics_MI", "efdfcfb3-cfd3-c4a8-dbd0-b95663501e60", "270 ChangeMainElectronics_MI", "The code on the CPU modem failed a CRC check. Access to program and constant data possibly corrupted.")), 
                new EnumListItem(14, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_RAMDefectOnMB_1_go, new LocalizedString("DeviceModelResources", "271MainElectronicFailure", "74baa878-af6b-fb7e-9aed-bf4757242878", "271 MainElectronicFailure", "Ram on CPU modem is defective"), new LocalizedString("DeviceModelResources", "125RestartDeviceAndChangeMain_MI", "c7aaecd5-0703-0cb2-ecde-ec9d7e764c7f", "271 RestartDeviceAndChangeMain_MI", "Ram on CPU modem is defective")), 
                new EnumListItem(15, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_InternalCriticalError_1_go, new LocalizedString("DeviceModelResources", "272MainElectronicFailure", "0037efe9-f2e9-1ea3-6ce6-8398a85dacbe", "272 MainElectronicFailure", "Internal critical error (used by ProToF Software)"), new LocalizedString("DeviceModelResources", "121RestartDeviceAndContactEH_MI", "f40f7c87-0716-d0dc-cc4d-d8e710918cc1", "272 RestartDeviceAndContactEH_MI", "Internal critical error (used by ProToF Software)")), 
                new EnumListItem(16, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MemoryHardwareError_1_go, new LocalizedString("DeviceModelResources", "273MainElectronicFailure", "f609ac98-e2f2-eba9-85e5-9f29b489c2e8", "273 MainElectronicFailure", "no description available"), new LocalizedString("DeviceModelResources", "152ChangeElectronic_MI", "e7d15cfd-9f08-aaba-d5c5-c0729e384c76", "273 ChangeElectronic_MI", "no description available")), 
                new EnumListItem(17, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ElectronicInitialization_1_go, new LocalizedString("DeviceModelResources", "281ElectronicInitialization", "d40ee30a-5f39-a719-2565-9c456eb5c4ec", "281 ElectronicInitialization", "STD 150"), new LocalizedString("DeviceModelResources", "60UpdateActivePleaseWait_MI", "18284c5f-4c2d-e6e2-da11-1e15124c71bc", "281 UpdateActivePleaseWait_MI", "STD 150")), 
                new EnumListItem(18, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MemoryContentErrorDAT_1_go, new LocalizedString("DeviceModelResources", "283MemoryContent", "a8cbaca8-caa3-0ca8-50df-aea541115637", "283 MemoryContent", "no description available"), new LocalizedString("DeviceModelResources", "367ResetDeviceContactService_MI", "052a2c49-3942-9fdb-d759-02e71895a6b2", "283 ResetDeviceContactService_MI", "no description available")), 
                new EnumListItem(19, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_VerificationActive_1_go, new LocalizedString("DeviceModelResources", "302DeviceVerificationActive", "1d241af3-e3b3-029b-9dcd-847f9fb37bd4", "302 DeviceVerificationActive", "no description available"), new LocalizedString("DeviceModelResources", "494DeviceVerificationActive_MI", "17e043fa-ed34-e6e1-fb49-c9d08f7ba9ae", "302 DeviceVerificationActive_MI", "no description available")), 
                new EnumListItem(20, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MemoryContentErrorPWD_1_go, new LocalizedString("DeviceModelResources", "311ElectronicFailure", "afc3a0aa-cfe5-faa3-3fc0-a19aad86c894", "311 ElectronicFailure", "Drag - Indicator Memory corrupted."), new LocalizedString("DeviceModelResources", "225ResetDeviceContactService_MI", "052a385f-2942-9fdb-d759-02e71894a2b0", "311 ResetDeviceContactService_MI", "Drag - Indicator Memory corrupted.")), 
                new EnumListItem(21, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ElectrodeAmplifierLinearity_1_go, new LocalizedString("DeviceModelResources", "322ElectronicDrift", "112ef0e2-b0c1-259e-9bf6-ab72d1aa83b1", "322 ElectronicDrift", "no description available"), new LocalizedString("DeviceModelResources", "343PerformVerificChangeElectronic_MI", "2efd6671-8e94-6a52-934f-473819ebfa21", "322 PerformVerificChangeElectronic_MI", "no description available")), 
                new EnumListItem(22, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_IODiagCommunicationError_1_go, new LocalizedString("DeviceModelResources", "375IOCommunication", "d1bf7c6c-95cd-17a8-8ffb-a04fb2bbc4d6", "375 IOCommunication", "A communication error between MB and IO module is detected"), new LocalizedString("DeviceModelResources", "263RestartDeviceAndChangeMain_MI", "1248475b-356c-fc02-312a-24f4fd8c83f2", "375 RestartDeviceAndChangeMain_MI", "A communication error between MB and IO module is detected")), 
                new EnumListItem(23, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_MemoryHardwareErrorDAT_1_go, new LocalizedString("DeviceModelResources", "382DataStorage", "5abfb494-d2d7-f8a1-70a5-a11963322669", "382 DataStorage", "no description available"), new LocalizedString("DeviceModelResources", "365DatModuleChangeDat_MI", "f0ba3821-e93a-e1a0-cff3-fbb69f53459f", "382 DatModuleChangeDat_MI", "no description available")), 
                new EnumListItem(24, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_go, new LocalizedString("DeviceModelResources", "383MemoryContent", "e73f10b8-074e-8266-6dc8-9e5bc7c7b002", "383 MemoryContent", "Content of the TDAT does not fit to the device type."), new LocalizedString("DeviceModelResources", "366CheckChangeDATModuleEH_MI", "36f74f83-5e64-db07-244d-563e0399d5ea", "383 CheckChangeDATModuleEH_MI", "Content of the TDAT does not fit to the device type.")), 
                new EnumListItem(25, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_Reserved2_1_go, new LocalizedString("DeviceModelResources", "390SpecialEventX", "301d3217-837a-ab41-2e7c-e123133f5e6c", "390 SpecialEventX", "no description available"), new LocalizedString("DeviceModelResources", "274ContactService_MI", "5c3de1c5-c4de-a153-1b8b-4a64671c00e6", "390 ContactService_MI", "no description available")), 
                new EnumListItem(26, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_LastParaDownloadNotSuccessful_1_go, new LocalizedString("DeviceModelResources", "410DataTransfer", "c915f49e-e6a8-fa6a-9ee6-8384ccb6c9e6", "410 DataTransfer", "Last parameter download ended up with errors"), new LocalizedString("DeviceModelResources", "139RetryDownload_MI", "e0ef46ef-e611-ebfa-0c73-c8e1e68556ae", "410 RetryDownload_MI", "Last parameter download ended up with errors")), 
                new EnumListItem(27, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ParaDownloadVerificationActive_1_go, new LocalizedString("DeviceModelResources", "411UpDownloadActive", "04ead7f3-593b-36fe-a3f8-5c8fc9adbbde", "411 UpDownloadActive", "Parameter download verification active."), new LocalizedString("DeviceModelResources", "104UpDownloadActive_MI", "d4017955-f838-04f4-b048-1c101cd28775", "411 UpDownloadActive_MI", "Parameter download verification active.")), 
                new EnumListItem(28, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_Trim_1_go, new LocalizedString("DeviceModelResources", "431TrimX_1", "3a592d30-3a1d-3592-c613-d9acadd0d617", "431 TrimX_1", "STD 150"), new LocalizedString("DeviceModelResources", "4SensorTrim_MI", "4b715c35-6853-1423-f965-4e40eeb8e216", "431 SensorTrim_MI", "STD 150")), 
                new EnumListItem(29, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_go, new LocalizedString("DeviceModelResources", "437ConfigurationIncompatible", "ac783b86-b49c-c04f-48c5-795ea3808cb4", "437 ConfigurationIncompatible", "Configuration Set (parameter values) is not compatible with the present software version. This can happen after software up/downgarde or change of mainboard."), new LocalizedString("DeviceModelResources", "96RestartDeviceAndContactEH_MI", "b1d7d1c8-f1e1-8b8e-cfd5-b1ba3cf1232a", "437 RestartDeviceAndContactEH_MI", "Configuration Set (parameter values) is not compatible with the present software version. This can happen after software up/downgarde or change of mainboard.")), 
                new EnumListItem(30, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_LastParaDownloadWithWarnings_1_go, new LocalizedString("DeviceModelResources", "438Dataset", "91b79388-b8eb-c185-c0dc-8b90cf534e45", "438 Dataset", "Last parameter download ended up with warnings (parameters not avaiable)"), new LocalizedString("DeviceModelResources", "106CheckDownloadFileAndDeviceConfig_MI", "6342abb9-2854-6a51-1b93-b7a134bac715", "438 CheckDownloadFileAndDeviceConfig_MI", "Last parameter download ended up with warnings (parameters not avaiable)")), 
                new EnumListItem(31, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_RangeCurrentOut_1_go, new LocalizedString("DeviceModelResources", "441CurrentOutputXY_1", "94c0788f-eafa-f22f-9b92-52255d4b408e", "441 CurrentOutputXY_1", "Current output out of range"), new LocalizedString("DeviceModelResources", "153RangeCurrentOut_MI", "669a0aef-d283-9c6c-92d9-a4ad75834047", "441 RangeCurrentOut_MI", "Current output out of range")), 
                new EnumListItem(32, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_RangeFrequencyOut_1_go, new LocalizedString("DeviceModelResources", "442FrequencyOutput", "85cfaa98-8eeb-1787-aeb6-3b0954455793", "442 FrequencyOutput", "no description available"), new LocalizedString("DeviceModelResources", "138RangeFrequencyOut_MI", "f5edd4f5-d3d3-d360-dbe2-ac988a6615a7", "442 RangeFrequencyOut_MI", "no description available")), 
                new EnumListItem(33, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_RangePulseOut_1_go, new LocalizedString("DeviceModelResources", "443PulseOutput", "77bf3a2f-6d48-9a02-5284-51181b5c6b74", "443 PulseOutput", "no description available"), new LocalizedString("DeviceModelResources", "140RangePulseOut_MI", "ac90cc8f-869c-879a-bce1-4679771bee21", "443 RangePulseOut_MI", "no description available")), 
                new EnumListItem(34, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_PositiveZeroReturn_1_go, new LocalizedString("DeviceModelResources", "453FlowOverride", "94d7a8ae-e4b3-0e97-4d70-f512354d4481", "453 FlowOverride", "no description available"), new LocalizedString("DeviceModelResources", "148DeactivateFlowOverride_MI", "f5d73009-da3d-2a07-7002-c2d5bc7aa59e", "453 DeactivateFlowOverride_MI", "no description available")), 
                new EnumListItem(35, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_SimulationFailsafe_1_go, new LocalizedString("DeviceModelResources", "484SimulationFailureMode", "16aeae96-dbc4-e78b-b4e0-808d7b89c8ea", "484 SimulationFailureMode", "no description available"), new LocalizedString("DeviceModelResources", "144DeactivateSimulation_MI", "d6da291b-043d-d9b8-a2f5-a5bed0667f6e", "484 DeactivateSimulation_MI", "no description available")), 
                new EnumListItem(36, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_SimulationFlow_1_go, new LocalizedString("DeviceModelResources", "485SimulationMeasuredVariable", "0cf08094-ddf7-e894-94e2-9d92a1a8c7e7", "485 SimulationMeasuredVariable", "no description available"), new LocalizedString("DeviceModelResources", "147DeactivateSimulation_MI", "cff50a14-a2dc-b5b2-d5e6-a091a5605455", "485 DeactivateSimulation_MI", "no description available")), 
                new EnumListItem(37, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_SimulationCurrentOutput_1_go, new LocalizedString("DeviceModelResources", "491SimulationCurrentOutputX_1", "042201f9-6c76-8921-1243-aa5e9cc8c6ad", "491 SimulationCurrentOutputX_1", "STD 150"), new LocalizedString("DeviceModelResources", "14DeactivateSimulation_MI", "f521620c-2d57-dec7-0b2e-efe6916d7ad8", "491 DeactivateSimulation_MI", "STD 150")), 
                new EnumListItem(38, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_SimulationFrequencyOut_1_go, new LocalizedString("DeviceModelResources", "492SimulationFrequencyOutput", "081e29ef-684a-9c16-1fb4-7f9597b48eda", "492 SimulationFrequencyOutput", "no description available"), new LocalizedString("DeviceModelResources", "141SimulationFreqOut_MI", "d9d65218-3446-1c83-aa0f-c1d17c8e7581", "492 SimulationFreqOut_MI", "no description available")), 
                new EnumListItem(39, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_SimulationPulseOut_1_go, new LocalizedString("DeviceModelResources", "493SimulationPulseOutput", "179cbda5-dbc4-f19f-b7e7-706a95c4cc03", "493 SimulationPulseOutput", "no description available"), new LocalizedString("DeviceModelResources", "142SimulationPulseOut_MI", "e2f7482f-b4f8-d8b6-9be3-bfc1af5e5364", "493 SimulationPulseOut_MI", "no description available")), 
                new EnumListItem(40, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_SimulationStateOut_1_go, new LocalizedString("DeviceModelResources", "494SwitchOutputSimulation", "091298b1-e0c6-179e-9edd-78908fbec1f6", "494 SwitchOutputSimulation", "no description available"), new LocalizedString("DeviceModelResources", "143SimulationStateOut_MI", "e2f7482f-b7f7-cdb7-9be3-c2c0a45f5365", "494 SimulationStateOut_MI", "no description available")), 
                new EnumListItem(41, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_DiagnosticSimulation_1_go, new LocalizedString("DeviceModelResources", "495SimulationDiagnosticEvent", "1426ea09-4a5d-8770-7ef0-a4776fa9b6f7", "495 SimulationDiagnosticEvent", "no description available"), new LocalizedString("DeviceModelResources", "350DeactivateSimulation_MI", "e9d43040-0306-fa10-dbfe-97b8bc8e9685", "495 DeactivateSimulation_MI", "no description available")), 
                new EnumListItem(42, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_Electrode1Potential_1_go, new LocalizedString("DeviceModelResources", "500ElectrodeXPotentialExceeded", "e74d0501-3b3c-39e7-adf3-941ea08fc4db", "500 ElectrodeXPotentialExceeded", "Potential der E1 Elektrode ausserhalb der Grenzen"), new LocalizedString("DeviceModelResources", "347CheckProcessConditions_MI", "cfea2e19-e228-18dd-1a97-baaae77e99c7", "500 CheckProcessConditions_MI", "Potential der E1 Elektrode ausserhalb der Grenzen")), 
                new EnumListItem(43, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ElectrodeCleaningCircuitry_1_go, new LocalizedString("DeviceModelResources", "530ElectrodeCleaningIsRunning", "0b28c7db-1b3b-86fe-2a65-20d71cb2afdf", "530 ElectrodeCleaningIsRunning", "no description available"), new LocalizedString("DeviceModelResources", "346CheckProcessConditions_MI", "c9de3b7c-3f75-3bf6-1f20-fec9f2d8c006", "530 CheckProcessConditions_MI", "no description available")), 
                new EnumListItem(44, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_EPDNotAdjusted_1_go, new LocalizedString("DeviceModelResources", "531EmptyPipeDetection", "95618a8a-b8c0-ea9e-5deb-453769365179", "531 EmptyPipeDetection", "no description available"), new LocalizedString("DeviceModelResources", "363EPDNotAdjusted_MI", "9597d8bb-78bb-386e-6ccf-d5c73d13241c", "531 EPDNotAdjusted_MI", "no description available")), 
                new EnumListItem(45, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_IPAddressConflict_1_go, new LocalizedString("DeviceModelResources", "537Configuration", "a1c4b06f-86dc-11b1-2c50-3dd35b4e4f7a", "537 Configuration", "An IP Address conflict has been detected."), new LocalizedString("DeviceModelResources", "330CheckChangeIPAddress_MI", "dbb1de3f-fdec-8e83-ccbf-e3d5b3613167", "537 CheckChangeIPAddress_MI", "An IP Address conflict has been detected.")), 
                new EnumListItem(46, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_Reserved3_1_go, new LocalizedString("DeviceModelResources", "590SpecialEventX", "301d3217-837a-ab41-2e7c-e223133f5e6c", "590 SpecialEventX", "no description available"), new LocalizedString("DeviceModelResources", "292ContactService_MI", "5c3de1c5-c4de-a153-1c8b-4a64671c02e4", "590 ContactService_MI", "no description available")), 
                new EnumListItem(47, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ReadBackCurrentIsWrongAlarm_1_go, new LocalizedString("DeviceModelResources", "803CurrentLoopX", "05a4a54c-d2c6-fb9c-7ee8-7da9a8b288e2", "803 CurrentLoopX", "no description available"), new LocalizedString("DeviceModelResources", "173CheckWiring_MI", "cb981b26-fd39-90bd-9118-f8c99b5d765b", "803 CheckWiring_MI", "no description available")), 
                new EnumListItem(48, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ElecTempTooHigh_1_go, new LocalizedString("DeviceModelResources", "832ElectronicTemperatureTooHigh", "17fcc3e5-3aef-f95d-a6c2-9f97c193b2ea", "832 ElectronicTemperatureTooHigh", "Set, if the measured electronics temperature is too high"), new LocalizedString("DeviceModelResources", "195ReduceAmbientTemperature_MI", "8ac53a39-e503-13ad-b40d-ecaeda637878", "832 ReduceAmbientTemperature_MI", "Set, if the measured electronics temperature is too high")), 
                new EnumListItem(49, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_ElecTempTooLow_1_go, new LocalizedString("DeviceModelResources", "833ElectronicTemperatureTooLow", "e5eff097-e1e2-c098-7bfc-9992c584d0f9", "833 ElectronicTemperatureTooLow", "Set, if the measured electronics temperature is too low"), new LocalizedString("DeviceModelResources", "193IncreaseAmbientTemperature_MI", "c3d5233a-ba19-f017-bd0e-ed9ded9a7059", "833 IncreaseAmbientTemperature_MI", "Set, if the measured electronics temperature is too low")), 
                new EnumListItem(50, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_FluidTempTooHigh_1_go, new LocalizedString("DeviceModelResources", "834ProcessTemperatureTooHigh", "1510f369-e4e5-1c76-72ed-9d79afb39fc9", "834 ProcessTemperatureTooHigh", "Set, if the measured fluid temperature is too high"), new LocalizedString("DeviceModelResources", "197ReduceProcessTemperature_MI", "d199234d-0808-d005-c8e5-ecd4b68c8799", "834 ReduceProcessTemperature_MI", "Set, if the measured fluid temperature is too high")), 
                new EnumListItem(51, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_FluidTempTooLow_1_go, new LocalizedString("DeviceModelResources", "835ProcessTemperatureTooLow", "14b0659a-e1fa-fa5b-a1db-b265beb58ef6", "835 ProcessTemperatureTooLow", "Set, if the measured fluid temperature is too low"), new LocalizedString("DeviceModelResources", "198IncreaseProcessTemperature_MI", "ace52d31-0fdb-e6e2-32ee-edd5a59faf9c", "835 IncreaseProcessTemperature_MI", "Set, if the measured fluid temperature is too low")), 
                new EnumListItem(52, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_FlowMonitoring_1_go, new LocalizedString("DeviceModelResources", "842ProcessLimit", "998a8fa6-7e86-5430-2687-4e20544e6458", "842 ProcessLimit", "Set, if FlowMonitoring detects low flow (Low Flow Cutoff)"), new LocalizedString("DeviceModelResources", "145LowFlow_MI", "6267e3ec-6789-4353-817c-85675ceee4d1", "842 LowFlow_MI", "Set, if FlowMonitoring detects low flow (Low Flow Cutoff)")), 
                new EnumListItem(53, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_DensityMonitoring_1_go, new LocalizedString("DeviceModelResources", "862EmptyPipe", "8ac39c88-3f82-a645-402a-390153566690", "862 EmptyPipe", "no description available"), new LocalizedString("DeviceModelResources", "146EmptyPipe_MI", "99759ec9-92dd-893e-b0ca-7d737a341250", "862 EmptyPipe_MI", "no description available")), 
                new EnumListItem(54, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_InputSignal_1_go, new LocalizedString("DeviceModelResources", "882InputSignal", "385b29fd-6f6e-b825-4687-2c18503f1570", "882 InputSignal", "STD 150"), new LocalizedString("DeviceModelResources", "49InputSignal_MI", "4b84c8c7-caac-553e-689d-6b322df0f414", "882 InputSignal_MI", "STD 150")), 
                new EnumListItem(55, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_CoilSymmetry_1_go, new LocalizedString("DeviceModelResources", "937EMCInfluence", "93b8332d-3a7b-6e28-1862-3e285b604744", "937 EMCInfluence", "no description available"), new LocalizedString("DeviceModelResources", "340ChangeMainElectronics_MI", "e59dce08-9e0b-c0b9-b5df-93929e124292", "937 ChangeMainElectronics_MI", "no description available")), 
                new EnumListItem(56, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_CoilNotStable_1_go, new LocalizedString("DeviceModelResources", "938EMCInfluence", "70ae903d-684d-8316-2942-281d454a5d69", "938 EMCInfluence", "no description available"), new LocalizedString("DeviceModelResources", "283CheckEMCChangeElectronic_MI", "d5d933f8-03d2-c8a7-df03-bcb1822b235f", "938 CheckEMCChangeElectronic_MI", "no description available")), 
                new EnumListItem(57, (uint)DiagCodeSimulation_ENUM32_List.NotCategorized_Reserved4_1_go, new LocalizedString("DeviceModelResources", "990SpecialEventX", "301d3217-837a-ab41-2e7c-e323133f5e6c", "990 SpecialEventX", "no description available"), new LocalizedString("DeviceModelResources", "293ContactService_MI", "5c3de1c5-c4de-a153-1d8b-4a64671c02e5", "990 ContactService_MI", "no description available"))});
            // Returns the list that was just built. Each caller owns a separate instance, so
            // changes one caller makes to it cannot affect the result of a later `GetList` call.
            return list;
        }
    }
}
