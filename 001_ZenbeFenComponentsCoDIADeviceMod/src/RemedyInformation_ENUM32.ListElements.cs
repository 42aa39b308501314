namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;

    using ZenbeFen.Components.CoDIA.DeviceApplication.Extension.Utilities;

    /// <summary>
    ///     Representing the enumeration list elements <c>remedy information</c> in the <see cref="DeviceModel"></see>.
    /// </summary>
    public partial class RemedyInformation_ENUM32 : IEDDEnumerationListProvider
    {
        #region enumerations

        /// <summary>
        /// List elements of the enumeration list.
        /// </summary>
        public enum RemedyInformation_ENUM32_List : uint
        {
            /// <summary>
        /// <c>Use a new and clean membrane cap for the electrode. Refer to User Manual. If error message remains replace converter electronic. </c> </summary>
            Failure_UnknownError_1_go = 16777547,
            /// <summary>
        /// <c>Use a new and clean membrane cap for the electrode. Refer to User Manual. If error message remains replace converter electronic. </c> </summary>
            Failure_UnknownError_1_come = 2164261195,
            /// <summary>
        /// <c>Replace the membrane cap of the electrode. Refer to User Manual. If error message remains, please contact Service/Customer Care. Improvement suggestion: Review heartbeat process and setup for possible process changes.</c> </summary>
            NotCategorized_UnknownError_1_go = 536871243,
            /// <summary>
        /// <c>Replace the membrane cap of the electrode. Refer to User Manual. If error message remains, please contact Service/Customer Care. Improvement suggestion: Review heartbeat process and setup for possible process changes.</c> </summary>
            NotCategorized_UnknownError_1_come = 2684354891,
            /// <summary>
        /// <c>Simulation! / Use a new and clean membrane cap for the electrode. Refer to User Manual. If error message remains replace converter electronic. </c> </summary>
            Sim_Failure_UnknownError_1_go = 25166155,
            /// <summary>
        /// <c>Simulation! / Use a new and clean membrane cap for the electrode. Refer to User Manual. If error message remains replace converter electronic. </c> </summary>
            Sim_Failure_UnknownError_1_come = 2172649803,
            /// <summary>
        /// <c>Simulation! / Replace the membrane cap of the electrode. Refer to User Manual. If error message remains, please contact Service/Customer Care. Improvement suggestion: Review heartbeat process and setup for possible process changes.</c> </summary>
            Sim_NotCategorized_UnknownError_1_go = 545259851,
            /// <summary>
        /// <c>Simulation! / Replace the membrane cap of the electrode. Refer to User Manual. If error message remains, please contact Service/Customer Care. Improvement suggestion: Review heartbeat process and setup for possible process changes.</c> </summary>
            Sim_NotCategorized_UnknownError_1_come = 2692743499,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_PulseOutPulsatingBuffer_1_go = 16777505,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_PulseOutPulsatingBuffer_1_come = 2164261153,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_PulseOutPulsatingBuffer_1_go = 536871201,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_PulseOutPulsatingBuffer_1_come = 2684354849,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_PulseOutPulsatingBuffer_1_go = 67109153,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_PulseOutPulsatingBuffer_1_come = 2214592801,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_PulseOutPulsatingBuffer_1_go = 33554721,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_PulseOutPulsatingBuffer_1_come = 2181038369,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_PulseOutPulsatingBuffer_1_go = 134218017,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_PulseOutPulsatingBuffer_1_come = 2281701665,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_CdiUserLevelChanged_1 = 268435854,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_ParameterChanged_1 = 268435547,
            /// <summary>
        /// <c>Replace converter/sensor electronic</c> </summary>
            Failure_ROMDefectOnMB_1_go = 16777340,
            /// <summary>
        /// <c>Replace converter/sensor electronic</c> </summary>
            Failure_ROMDefectOnMB_1_come = 2164260988,
            /// <summary>
        /// <c>Replace converter electronic</c> </summary>
            NotCategorized_ROMDefectOnMB_1_go = 536871036,
            /// <summary>
        /// <c>Replace converter electronic</c> </summary>
            NotCategorized_ROMDefectOnMB_1_come = 2684354684,
            /// <summary>
        /// <c>Simulation! / Replace converter/sensor electronic</c> </summary>
            Sim_Failure_ROMDefectOnMB_1_go = 25165948,
            /// <summary>
        /// <c>Simulation! / Replace converter/sensor electronic</c> </summary>
            Sim_Failure_ROMDefectOnMB_1_come = 2172649596,
            /// <summary>
        /// <c>Simulation! / Replace converter electronic</c> </summary>
            Sim_NotCategorized_ROMDefectOnMB_1_go = 545259644,
            /// <summary>
        /// <c>Simulation! / Replace converter electronic</c> </summary>
            Sim_NotCategorized_ROMDefectOnMB_1_come = 2692743292,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationCurrentOutput_1_go = 33554446,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationCurrentOutput_1_come = 2181038094,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationCurrentOutput_1_go = 536870926,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationCurrentOutput_1_come = 2684354574,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationCurrentOutput_1_go = 41943054,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationCurrentOutput_1_come = 2189426702,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationCurrentOutput_1_go = 545259534,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationCurrentOutput_1_come = 2692743182,
            /// <summary>
        /// <c>On-board storage: Reinsert sensor cable, if error message remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.</c> </summary>
            Failure_MemoryHardwareErrorDAT_1_go = 16777581,
            /// <summary>
        /// <c>On-board storage: Reinsert sensor cable, if error message remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.</c> </summary>
            Failure_MemoryHardwareErrorDAT_1_come = 2164261229,
            /// <summary>
        /// <c>Reinsert sensor cable, if error message remains replace sensor </c> </summary>
            NotCategorized_MemoryHardwareErrorDAT_1_go = 536871277,
            /// <summary>
        /// <c>Reinsert sensor cable, if error message remains replace sensor </c> </summary>
            NotCategorized_MemoryHardwareErrorDAT_1_come = 2684354925,
            /// <summary>
        /// <c>Simulation! / On-board storage: Reinsert sensor cable, if error message remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.</c> </summary>
            Sim_Failure_MemoryHardwareErrorDAT_1_go = 25166189,
            /// <summary>
        /// <c>Simulation! / On-board storage: Reinsert sensor cable, if error message remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.</c> </summary>
            Sim_Failure_MemoryHardwareErrorDAT_1_come = 2172649837,
            /// <summary>
        /// <c>Simulation! / Reinsert sensor cable, if error message remains replace sensor </c> </summary>
            Sim_NotCategorized_MemoryHardwareErrorDAT_1_go = 545259885,
            /// <summary>
        /// <c>Simulation! / Reinsert sensor cable, if error message remains replace sensor </c> </summary>
            Sim_NotCategorized_MemoryHardwareErrorDAT_1_come = 2692743533,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ISMDiagCommunicationError_1_go = 16777545,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ISMDiagCommunicationError_1_come = 2164261193,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ISMDiagCommunicationError_1_go = 536871241,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ISMDiagCommunicationError_1_come = 2684354889,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ISMDiagCommunicationError_1_go = 25166153,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ISMDiagCommunicationError_1_come = 2172649801,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ISMDiagCommunicationError_1_go = 545259849,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ISMDiagCommunicationError_1_come = 2692743497,
            /// <summary>
        /// <c>On-board storage: Perform electronic reinitialization, if error message remains replace converter electronics. TDAT 6200/6700 storage: Confirm reinitialization is intended or cancel  process. If error message remains replace converter electronics</c> </summary>
            Failure_ElectronicInitialization_1_go = 16777276,
            /// <summary>
        /// <c>On-board storage: Perform electronic reinitialization, if error message remains replace converter electronics. TDAT 6200/6700 storage: Confirm reinitialization is intended or cancel  process. If error message remains replace converter electronics</c> </summary>
            Failure_ElectronicInitialization_1_come = 2164260924,
            /// <summary>
        /// <c>Perform electronic reinitialization, if error message remains replace converter electronics</c> </summary>
            NotCategorized_ElectronicInitialization_1_go = 536870972,
            /// <summary>
        /// <c>Perform electronic reinitialization, if error message remains replace converter electronics</c> </summary>
            NotCategorized_ElectronicInitialization_1_come = 2684354620,
            /// <summary>
        /// <c>Simulation! / On-board storage: Perform electronic reinitialization, if error message remains replace converter electronics. TDAT 6200/6700 storage: Confirm reinitialization is intended or cancel  process. If error message remains replace converter electronics</c> </summary>
            Sim_Failure_ElectronicInitialization_1_go = 25165884,
            /// <summary>
        /// <c>Simulation! / On-board storage: Perform electronic reinitialization, if error message remains replace converter electronics. TDAT 6200/6700 storage: Confirm reinitialization is intended or cancel  process. If error message remains replace converter electronics</c> </summary>
            Sim_Failure_ElectronicInitialization_1_come = 2172649532,
            /// <summary>
        /// <c>Simulation! / Perform electronic reinitialization, if error message remains replace converter electronics</c> </summary>
            Sim_NotCategorized_ElectronicInitialization_1_go = 545259580,
            /// <summary>
        /// <c>Simulation! / Perform electronic reinitialization, if error message remains replace converter electronics</c> </summary>
            Sim_NotCategorized_ElectronicInitialization_1_come = 2692743228,
            /// <summary>
        /// <c>Press &quot;YES&quot; to confirm download and restart execution of critical software. If error message remains replace current converter electronics and verify firmware for the new one. </c> </summary>
            Failure_CriticalSWIsModifiedWithoutPermit_1_go = 16777344,
            /// <summary>
        /// <c>Press &quot;YES&quot; to confirm download and restart execution of critical software. If error message remains replace current converter electronics and verify firmware for the new one. </c> </summary>
            Failure_CriticalSWIsModifiedWithoutPermit_1_come = 2164260992,
            /// <summary>
            /// NotCategorized codes set bit 29 (536870912) on top of the event number. Here
            /// 536871040 - 536870912 = 128, the same event number as the Failure pair above, so
            /// only the severity bits differ between these entries.
            /// </summary>
            NotCategorized_CriticalSWIsModifiedWithoutPermit_1_go = 536871040,
            /// <summary>
            /// The "come" value is the "go" value plus bit 31 (2147483648): 536871040 + 2147483648
            /// = 2684354688. This is why every "come" code exceeds int range and the enum needs the
            /// uint base type.
            /// </summary>
            NotCategorized_CriticalSWIsModifiedWithoutPermit_1_come = 2684354688,
            /// <summary>
        /// <c>If density entry incorrect: correct density in converter. Replace transmitter components in case the error remains.</c> </summary>
            Out_of_specification_DensityMonitoring_1_go = 134217874,
            /// <summary>
        /// <c>If density entry incorrect: correct density in converter. Replace transmitter components in case the error remains.</c> </summary>
            Out_of_specification_DensityMonitoring_1_come = 2281701522,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_DensityMonitoring_1_go = 536871058,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_DensityMonitoring_1_come = 2684354706,
            /// <summary>
        /// <c>Simulation! / If density entry incorrect: correct density in converter. Replace transmitter components in case the error remains.</c> </summary>
            Sim_Out_of_specification_DensityMonitoring_1_go = 142606482,
            /// <summary>
        /// <c>Simulation! / If density entry incorrect: correct density in converter. Replace transmitter components in case the error remains.</c> </summary>
            Sim_Out_of_specification_DensityMonitoring_1_come = 2290090130,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_DensityMonitoring_1_go = 545259666,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_DensityMonitoring_1_come = 2692743314,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_VerificationFailModuleIO_1 = 268435915,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_HWWriteProtectionChanged_1 = 268435566,
            /// <summary>
            /// Reserved..
            /// </summary>
            Failure_Reserved4_1_go = 16777509,
            /// <summary>
            /// Reserved..
            /// </summary>
            Failure_Reserved4_1_come = 2164261157,
            /// <summary>
            /// Reserved..
            /// </summary>
            NotCategorized_Reserved4_1_go = 536871205,
            /// <summary>
            /// Reserved..
            /// </summary>
            NotCategorized_Reserved4_1_come = 2684354853,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_Failure_Reserved4_1_go = 25166117,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_Failure_Reserved4_1_come = 2172649765,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_NotCategorized_Reserved4_1_go = 545259813,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_NotCategorized_Reserved4_1_come = 2692743461,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationFrequencyOut_1_go = 33554573,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationFrequencyOut_1_come = 2181038221,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationFrequencyOut_1_go = 536871053,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationFrequencyOut_1_come = 2684354701,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationFrequencyOut_1_go = 41943181,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationFrequencyOut_1_come = 2189426829,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationFrequencyOut_1_go = 545259661,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationFrequencyOut_1_come = 2692743309,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_VerificationFailSensorElectronicModule_1 = 268435918,
            /// <summary>
        /// <c>On-board storage: Reload sensor configuration. In case error remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.  </c> </summary>
            Failure_MemoryHardwareError_1_go = 16777368,
            /// <summary>
        /// <c>On-board storage: Reload sensor configuration. In case error remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.  </c> </summary>
            Failure_MemoryHardwareError_1_come = 2164261016,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            NotCategorized_MemoryHardwareError_1_go = 536871064,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            NotCategorized_MemoryHardwareError_1_come = 2684354712,
            /// <summary>
        /// <c>Simulation! / On-board storage: Reload sensor configuration. In case error remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.</c> </summary>
            Sim_Failure_MemoryHardwareError_1_go = 25165976,
            /// <summary>
        /// <c>Simulation! / On-board storage: Reload sensor configuration. In case error remains replace sensor. TDAT 6200/6700 storage: Confirm reinitialization is intended. Press &apos;YES&apos; to confirm or &apos;NO&apos; to cancel process. If error message remains replace sensor.</c> </summary>
            Sim_Failure_MemoryHardwareError_1_come = 2172649624,
            /// <summary>
        /// <c>Simulation! / Replace sensor</c> </summary>
            Sim_NotCategorized_MemoryHardwareError_1_go = 545259672,
            /// <summary>
        /// <c>Simulation! / Replace sensor</c> </summary>
            Sim_NotCategorized_MemoryHardwareError_1_come = 2692743320,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_BusUserLevelChanged_1 = 268435853,
            /// <summary>
        /// <c>Press &quot;YES&quot; to confirm download. If error message remains replace converter electronics</c> </summary>
            Failure_MemoryHardwareErrorMainboard_1_go = 16777445,
            /// <summary>
        /// <c>Press &quot;YES&quot; to confirm download. If error message remains replace converter electronics</c> </summary>
            Failure_MemoryHardwareErrorMainboard_1_come = 2164261093,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_MemoryHardwareErrorMainboard_1_go = 536871141,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_MemoryHardwareErrorMainboard_1_come = 2684354789,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ParaDownloadActive_1_go = 33554537,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ParaDownloadActive_1_come = 2181038185,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ParaDownloadActive_1_go = 536871017,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ParaDownloadActive_1_come = 2684354665,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_RangeFrequencyOut_1_go = 16777354,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_RangeFrequencyOut_1_come = 2164261002,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_RangeFrequencyOut_1_go = 536871050,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_RangeFrequencyOut_1_come = 2684354698,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_RangeFrequencyOut_1_go = 25165962,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_RangeFrequencyOut_1_come = 2172649610,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_RangeFrequencyOut_1_go = 545259658,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_RangeFrequencyOut_1_come = 2692743306,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_RangeFrequencyOut_1_go = 67109002,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_RangeFrequencyOut_1_come = 2214592650,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_RangeFrequencyOut_1_go = 75497610,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_RangeFrequencyOut_1_come = 2222981258,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_RangeFrequencyOut_1_go = 33554570,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_RangeFrequencyOut_1_come = 2181038218,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_RangeFrequencyOut_1_go = 41943178,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_RangeFrequencyOut_1_come = 2189426826,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_RangeFrequencyOut_1_go = 134217866,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_RangeFrequencyOut_1_come = 2281701514,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_RangeFrequencyOut_1_go = 142606474,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_RangeFrequencyOut_1_come = 2290090122,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DisplayBackupClonePerformed_1 = 268435643,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Failure_BufferCurrentOut_1_go = 16777398,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Failure_BufferCurrentOut_1_come = 2164261046,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            NotCategorized_BufferCurrentOut_1_go = 536871094,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            NotCategorized_BufferCurrentOut_1_come = 2684354742,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Maintenance_BufferCurrentOut_1_go = 67109046,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Maintenance_BufferCurrentOut_1_come = 2214592694,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Check_BufferCurrentOut_1_go = 33554614,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Check_BufferCurrentOut_1_come = 2181038262,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Out_of_specification_BufferCurrentOut_1_go = 134217910,
            /// <summary>
        /// <c>Check , one or all outputs, as well as for connected wires  </c> </summary>
            Out_of_specification_BufferCurrentOut_1_come = 2281701558,
            /// <summary>
        /// <c>Simulation! / Replace transmitter/sensor electronic</c> </summary>
            Check_SimulationPulseOut_1_go = 33554574,
            /// <summary>
        /// <c>Simulation! / Replace transmitter/sensor electronic</c> </summary>
            Check_SimulationPulseOut_1_come = 2181038222,
            /// <summary>
        /// <c>Simulation! / Replace transmitter electronic</c> </summary>
            NotCategorized_SimulationPulseOut_1_go = 536871054,
            /// <summary>
        /// <c>Simulation! / Replace transmitter electronic</c> </summary>
            NotCategorized_SimulationPulseOut_1_come = 2684354702,
            /// <summary>
        /// <c>Simulation! / Replace transmitter/sensor electronic</c> </summary>
            Sim_Check_SimulationPulseOut_1_go = 41943182,
            /// <summary>
        /// <c>Simulation! / Replace transmitter/sensor electronic</c> </summary>
            Sim_Check_SimulationPulseOut_1_come = 2189426830,
            /// <summary>
        /// <c>Simulation! / Replace transmitter electronic</c> </summary>
            Sim_NotCategorized_SimulationPulseOut_1_go = 545259662,
            /// <summary>
        /// <c>Simulation! / Replace transmitter electronic</c> </summary>
            Sim_NotCategorized_SimulationPulseOut_1_come = 2692743310,
            /// <summary>
        /// <c>Replace sensor. Only if temperature measurement error remains, replace DN15/25 sensor electronics (DN40/50/80 sensor electronic within specific part code range only).</c> </summary>
            Failure_MeasTempCircShort_1_go = 16777430,
            /// <summary>
        /// <c>Replace sensor. Only if temperature measurement error remains, replace DN15/25 sensor electronics (DN40/50/80 sensor electronic within specific part code range only).</c> </summary>
            Failure_MeasTempCircShort_1_come = 2164261078,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            NotCategorized_MeasTempCircShort_1_go = 536871126,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            NotCategorized_MeasTempCircShort_1_come = 2684354774,
            /// <summary>
        /// <c>Check TDAT TA&lt;&gt;TA conflicts. Another TDAT has already the same IP 192.168.1.212 configured. Change IP address of the TDAT, or remove connected TDAT cable</c> </summary>
            Failure_IPAddressConflict_1_go = 16777546,
            /// <summary>
        /// <c>Check TDAT TA&lt;&gt;TA conflicts. Another TDAT has already the same IP 192.168.1.212 configured. Change IP address of the TDAT, or remove connected TDAT cable</c> </summary>
            Failure_IPAddressConflict_1_come = 2164261194,
            /// <summary>
            /// Not clear!..
            /// </summary>
            NotCategorized_IPAddressConflict_1_go = 536871242,
            /// <summary>
            /// Not clear!..
            /// </summary>
            NotCategorized_IPAddressConflict_1_come = 2684354890,
            /// <summary>
        /// <c>Simulation! / Check TDAT TA&lt;&gt;TA conflicts. Another TDAT has already the same IP 192.168.1.212 configured. Change IP address of the TDAT, or remove connected TDAT cable</c> </summary>
            Sim_Failure_IPAddressConflict_1_go = 25166154,
            /// <summary>
        /// <c>Simulation! / Check TDAT TA&lt;&gt;TA conflicts. Another TDAT has already the same IP 192.168.1.212 configured. Change IP address of the TDAT, or remove connected TDAT cable</c> </summary>
            Sim_Failure_IPAddressConflict_1_come = 2172649802,
            /// <summary>
            /// Not clear! /
            /// </summary>
            Sim_NotCategorized_IPAddressConflict_1_go = 545259850,
            /// <summary>
            /// Not clear! /
            /// </summary>
            Sim_NotCategorized_IPAddressConflict_1_come = 2692743498,
            /// <summary>
        /// <c>Verify TDAT content is compatible to sensor and present converter version, and the TDAT is not corrupt</c> </summary>
            Failure_TDAT_ContentIncompatibeOrCorrupt_1_go = 16777582,
            /// <summary>
        /// <c>Verify TDAT content is compatible to sensor and present converter version, and the TDAT is not corrupt</c> </summary>
            Failure_TDAT_ContentIncompatibeOrCorrupt_1_come = 2164261230,
            /// <summary>
        /// <c>Use storage device which contains backup or clone of (matching) converter. Verify storage device (e.g. TDAT) content is compatible to sensor and present converter version, and the TDAT is not corrupt.</c> </summary>
            NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_go = 536871278,
            /// <summary>
        /// <c>Use storage device which contains backup or clone of (matching) converter. Verify storage device (e.g. TDAT) content is compatible to sensor and present converter version, and the TDAT is not corrupt.</c> </summary>
            NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_come = 2684354926,
            /// <summary>
        /// <c>Simulation! / Verify TDAT content is compatible to sensor and present converter version, and the TDAT is not corrupt</c> </summary>
            Sim_Failure_TDAT_ContentIncompatibeOrCorrupt_1_go = 25166190,
            /// <summary>
        /// <c>Simulation! / Verify TDAT content is compatible to sensor and present converter version, and the TDAT is not corrupt</c> </summary>
            Sim_Failure_TDAT_ContentIncompatibeOrCorrupt_1_come = 2172649838,
            /// <summary>
        /// <c>Simulation! / Use storage device which contains backup or clone of (matching) converter. Verify storage device (e.g. TDAT) content is compatible to sensor and present converter version, and the TDAT is not corrupt.</c> </summary>
            Sim_NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_go = 545259886,
            /// <summary>
        /// <c>Simulation! / Use storage device which contains backup or clone of (matching) converter. Verify storage device (e.g. TDAT) content is compatible to sensor and present converter version, and the TDAT is not corrupt.</c> </summary>
            Sim_NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_come = 2692743534,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationFailsafe_1_go = 33554576,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationFailsafe_1_come = 2181038224,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationFailsafe_1_go = 536871056,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationFailsafe_1_come = 2684354704,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationFailsafe_1_go = 41943184,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationFailsafe_1_come = 2189426832,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationFailsafe_1_go = 545259664,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationFailsafe_1_come = 2692743312,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_RangePulseOut_1_go = 16777356,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_RangePulseOut_1_come = 2164261004,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_RangePulseOut_1_go = 536871052,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_RangePulseOut_1_come = 2684354700,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_RangePulseOut_1_go = 25165964,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_RangePulseOut_1_come = 2172649612,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_RangePulseOut_1_go = 545259660,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_RangePulseOut_1_come = 2692743308,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_RangePulseOut_1_go = 67109004,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_RangePulseOut_1_come = 2214592652,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_RangePulseOut_1_go = 75497612,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_RangePulseOut_1_come = 2222981260,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_RangePulseOut_1_go = 33554572,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_RangePulseOut_1_come = 2181038220,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_RangePulseOut_1_go = 41943180,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_RangePulseOut_1_come = 2189426828,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_RangePulseOut_1_go = 134217868,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_RangePulseOut_1_come = 2281701516,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_RangePulseOut_1_go = 142606476,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_RangePulseOut_1_come = 2290090124,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            Failure_MemoryHardwareErrorSensor_1_go = 16777447,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            Failure_MemoryHardwareErrorSensor_1_come = 2164261095,
            /// <summary>
        /// <c>Replace converter electronic/sensor</c> </summary>
            NotCategorized_MemoryHardwareErrorSensor_1_go = 536871143,
            /// <summary>
        /// <c>Replace converter electronic/sensor</c> </summary>
            NotCategorized_MemoryHardwareErrorSensor_1_come = 2684354791,
            /// <summary>
        /// <c>Simulation! / Replace sensor</c> </summary>
            Sim_Failure_MemoryHardwareErrorSensor_1_go = 25166055,
            /// <summary>
        /// <c>Simulation! / Replace sensor</c> </summary>
            Sim_Failure_MemoryHardwareErrorSensor_1_come = 2172649703,
            /// <summary>
        /// <c>Simulation! / Replace converter electronic/sensor</c> </summary>
            Sim_NotCategorized_MemoryHardwareErrorSensor_1_go = 545259751,
            /// <summary>
        /// <c>Simulation! / Replace converter electronic/sensor</c> </summary>
            Sim_NotCategorized_MemoryHardwareErrorSensor_1_come = 2692743399,
            /// <summary>
        /// <c>Reload sensor configuration. If error message remains replace current converter electronics and verify firmware for the new one. </c> </summary>
            Failure_MemoryContentErrorMainboard_1_go = 16777375,
            /// <summary>
        /// <c>Reload sensor configuration. If error message remains replace current converter electronics and verify firmware for the new one. </c> </summary>
            Failure_MemoryContentErrorMainboard_1_come = 2164261023,
            /// <summary>
            /// Event number 159, taken from 536871071 - 536870912. It matches
            /// Failure_MemoryContentErrorMainboard_1_go, where 16777375 - 16777216 = 159. Keep the
            /// low bits equal across a group so the entries stay one event.
            /// </summary>
            NotCategorized_MemoryContentErrorMainboard_1_go = 536871071,
            /// <summary>
            /// Adding bit 31 to the "go" value gives the "come" value: 536871071 + 2147483648 =
            /// 2684354719.
            /// </summary>
            NotCategorized_MemoryContentErrorMainboard_1_come = 2684354719,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DisplayBackupDeletePerformed_1 = 268435644,
            /// <summary>
            /// Reserved..
            /// </summary>
            Failure_Reserved3_1_go = 16777508,
            /// <summary>
            /// Reserved..
            /// </summary>
            Failure_Reserved3_1_come = 2164261156,
            /// <summary>
            /// Reserved..
            /// </summary>
            NotCategorized_Reserved3_1_go = 536871204,
            /// <summary>
            /// Reserved..
            /// </summary>
            NotCategorized_Reserved3_1_come = 2684354852,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_Failure_Reserved3_1_go = 25166116,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_Failure_Reserved3_1_come = 2172649764,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_NotCategorized_Reserved3_1_go = 545259812,
            /// <summary>
            /// Reserved..
            /// </summary>
            Sim_NotCategorized_Reserved3_1_come = 2692743460,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_EPDAdjOK_1 = 268435809,
            /// <summary>
        /// <c>Check electrode cleaning circuitry</c> </summary>
            Failure_Electrode1Potential_1_go = 16777563,
            /// <summary>
        /// <c>Check electrode cleaning circuitry</c> </summary>
            Failure_Electrode1Potential_1_come = 2164261211,
            /// <summary>
        /// <c>Check electrode cleaning circuitry</c> </summary>
            NotCategorized_Electrode1Potential_1_go = 536871259,
            /// <summary>
        /// <c>Check electrode cleaning circuitry</c> </summary>
            NotCategorized_Electrode1Potential_1_come = 2684354907,
            /// <summary>
            /// Sim codes add the simulation bit 8388608 to the severity bit. Here 16777216
            /// (Failure) + 8388608 + 347 = 25166171. The event number 347 is shared with
            /// Failure_Electrode1Potential_1_go.
            /// </summary>
            Sim_Failure_Electrode1Potential_1_go = 25166171,
            /// <summary>
            /// Adding bit 31 to the Sim "go" value gives this one: 25166171 + 2147483648 =
            /// 2172649819.
            /// </summary>
            Sim_Failure_Electrode1Potential_1_come = 2172649819,
            /// <summary>
            /// Simulation plus NotCategorized: 536870912 + 8388608 + 347 = 545259867. Each code can
            /// set only one severity bit, and the simulation bit is independent of it.
            /// </summary>
            Sim_NotCategorized_Electrode1Potential_1_go = 545259867,
            /// <summary>
            /// Adding bit 31 to the previous value gives 2692743515, which is still within uint
            /// range.
            /// </summary>
            Sim_NotCategorized_Electrode1Potential_1_come = 2692743515,
            /// <summary>
        /// <c>Check TDAT wiring (shield must only be connected  at the FT end) and check connections on the TDAT system</c> </summary>
            Failure_MeasTempCircOpen_1_go = 16777429,
            /// <summary>
        /// <c>Check TDAT wiring (shield must only be connected  at the FT end) and check connections on the TDAT system</c> </summary>
            Failure_MeasTempCircOpen_1_come = 2164261077,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_MeasTempCircOpen_1_go = 536871125,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_MeasTempCircOpen_1_come = 2684354773,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_MeasTempCircOpen_1_go = 25166037,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_MeasTempCircOpen_1_come = 2172649685,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_MeasTempCircOpen_1_go = 545259733,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_MeasTempCircOpen_1_come = 2692743381,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_CoilBalance_1_go = 134218067,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_CoilBalance_1_come = 2281701715,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_CoilBalance_1_go = 536871251,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_CoilBalance_1_come = 2684354899,
            /// <summary>
            /// Out_of_specification uses bit 27 (134217728). With simulation this is 134217728 +
            /// 8388608 + 339 = 142606675. Event number 339 matches
            /// Out_of_specification_CoilBalance_1_go.
            /// </summary>
            Sim_Out_of_specification_CoilBalance_1_go = 142606675,
            /// <summary>
            /// The "come" form is 142606675 + 2147483648 = 2290090323.
            /// </summary>
            Sim_Out_of_specification_CoilBalance_1_come = 2290090323,
            /// <summary>
            /// NotCategorized with simulation for event 339: 536870912 + 8388608 + 339 = 545259859.
            /// </summary>
            Sim_NotCategorized_CoilBalance_1_go = 545259859,
            /// <summary>
            /// Adding bit 31 gives 545259859 + 2147483648 = 2692743507.
            /// </summary>
            Sim_NotCategorized_CoilBalance_1_come = 2692743507,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_FluidTempTooHigh_1_go = 16777413,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_FluidTempTooHigh_1_come = 2164261061,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_FluidTempTooHigh_1_go = 536871109,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            NotCategorized_FluidTempTooHigh_1_come = 2684354757,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_Failure_FluidTempTooHigh_1_go = 25166021,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_Failure_FluidTempTooHigh_1_come = 2172649669,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_NotCategorized_FluidTempTooHigh_1_go = 545259717,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_NotCategorized_FluidTempTooHigh_1_come = 2692743365,
            /// <summary>
            /// Not clear: in fact only about to leave to define function?
            /// </summary>
            Maintenance_FluidTempTooHigh_1_go = 67109061,
            /// <summary>
            /// Not clear: in fact only about to leave to define function?
            /// </summary>
            Maintenance_FluidTempTooHigh_1_come = 2214592709,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_Maintenance_FluidTempTooHigh_1_go = 75497669,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_Maintenance_FluidTempTooHigh_1_come = 2222981317,
            /// <summary>
        /// <c>Adjust, change pressure or velocity</c> </summary>
            Check_FluidTempTooHigh_1_go = 33554629,
            /// <summary>
        /// <c>Adjust, change pressure or velocity</c> </summary>
            Check_FluidTempTooHigh_1_come = 2181038277,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_Check_FluidTempTooHigh_1_go = 41943237,
            /// <summary>
        /// <c>Simulation! / Adjust, change pressure or velocity</c> </summary>
            Sim_Check_FluidTempTooHigh_1_come = 2189426885,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_FluidTempTooHigh_1_go = 134217925,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Out_of_specification_FluidTempTooHigh_1_come = 2281701573,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_FluidTempTooHigh_1_go = 142606533,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_FluidTempTooHigh_1_come = 2290090181,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_VerificationFailMeasuringError_1 = 268435913,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_SafteySequenceAborted_1 = 268435720,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_Trim_1_go = 33554436,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_Trim_1_come = 2181038084,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_Trim_1_go = 536870916,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_Trim_1_come = 2684354564,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_Trim_1_go = 41943044,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_Trim_1_come = 2189426692,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_Trim_1_go = 545259524,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_Trim_1_come = 2692743172,
            /// <summary>
            /// Replace.... /
            /// </summary>
            Failure_RAMDefectOnMB_1_go = 16777341,
            /// <summary>
            /// Replace .. /
            /// </summary>
            Failure_RAMDefectOnMB_1_come = 2164260989,
            /// <summary>
            /// Replace .. /
            /// </summary>
            NotCategorized_RAMDefectOnMB_1_go = 536871037,
            /// <summary>
            /// Replace . /
            /// </summary>
            NotCategorized_RAMDefectOnMB_1_come = 2684354685,
            /// <summary>
            /// Simulation! / Replace .. /
            /// </summary>
            Sim_Failure_RAMDefectOnMB_1_go = 25165949,
            /// <summary>
            /// Simulation! / Replace ... /
            /// </summary>
            Sim_Failure_RAMDefectOnMB_1_come = 2172649597,
            /// <summary>
            /// Simulation! / Replace . /
            /// </summary>
            Sim_NotCategorized_RAMDefectOnMB_1_go = 545259645,
            /// <summary>
            /// Simulation! / Replace .. /
            /// </summary>
            Sim_NotCategorized_RAMDefectOnMB_1_come = 2692743293,
            /// <summary>
            /// Not clear! /
            /// </summary>
            Information_ElectronicChange_1 = 268435593,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_PositiveZeroReturn_1_go = 33554580,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_PositiveZeroReturn_1_come = 2181038228,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_PositiveZeroReturn_1_go = 536871060,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_PositiveZeroReturn_1_come = 2684354708,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_PositiveZeroReturn_1_go = 41943188,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_PositiveZeroReturn_1_come = 2189426836,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_PositiveZeroReturn_1_go = 545259668,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_PositiveZeroReturn_1_come = 2692743316,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DisplayBackupStorePerformed_1 = 268435641,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_ResetTemperaturePointer_1 = 268435611,
            /// <summary>
        /// <c>Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            Out_of_specification_EPDNotAdjusted_1_go = 134218091,
            /// <summary>
        /// <c>Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            Out_of_specification_EPDNotAdjusted_1_come = 2281701739,
            /// <summary>
        /// <c>Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            NotCategorized_EPDNotAdjusted_1_go = 536871275,
            /// <summary>
        /// <c>Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            NotCategorized_EPDNotAdjusted_1_come = 2684354923,
            /// <summary>
        /// <c>Simulation! / Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            Sim_Out_of_specification_EPDNotAdjusted_1_go = 142606699,
            /// <summary>
        /// <c>Simulation! / Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            Sim_Out_of_specification_EPDNotAdjusted_1_come = 2290090347,
            /// <summary>
        /// <c>Simulation! / Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            Sim_NotCategorized_EPDNotAdjusted_1_go = 545259883,
            /// <summary>
        /// <c>Simulation! / Sensor without interruption have to fulfill specific field condition. As long as they do not the electrode potential adjustment can not Succeed. Check wiring and flowing medium.</c> </summary>
            Sim_NotCategorized_EPDNotAdjusted_1_come = 2692743531,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            Maintenance_LastParaDownloadWithWarnings_1_go = 67108970,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            Maintenance_LastParaDownloadWithWarnings_1_come = 2214592618,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            NotCategorized_LastParaDownloadWithWarnings_1_go = 536871018,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            NotCategorized_LastParaDownloadWithWarnings_1_come = 2684354666,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            Sim_Maintenance_LastParaDownloadWithWarnings_1_go = 75497578,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            Sim_Maintenance_LastParaDownloadWithWarnings_1_come = 2222981226,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            Sim_NotCategorized_LastParaDownloadWithWarnings_1_go = 545259626,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. </c> </summary>
            Sim_NotCategorized_LastParaDownloadWithWarnings_1_come = 2692743274,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_InternalCriticalError_1_go = 16777337,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_InternalCriticalError_1_come = 2164260985,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_InternalCriticalError_1_go = 536871033,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_InternalCriticalError_1_come = 2684354681,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_InternalCriticalError_1_go = 25165945,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_InternalCriticalError_1_come = 2172649593,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_InternalCriticalError_1_go = 545259641,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_InternalCriticalError_1_come = 2692743289,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_CoilResistance_1_go = 134218013,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_CoilResistance_1_come = 2281701661,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_CoilResistance_1_go = 536871197,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_CoilResistance_1_come = 2684354845,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_CoilResistance_1_go = 142606621,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_CoilResistance_1_come = 2290090269,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_CoilResistance_1_go = 545259805,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_CoilResistance_1_come = 2692743453,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DeviceOK_1 = 0,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_FreqOutPulsatingBuffer_1_go = 16777506,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_FreqOutPulsatingBuffer_1_come = 2164261154,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_FreqOutPulsatingBuffer_1_go = 536871202,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_FreqOutPulsatingBuffer_1_come = 2684354850,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_FreqOutPulsatingBuffer_1_go = 67109154,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_FreqOutPulsatingBuffer_1_come = 2214592802,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_FreqOutPulsatingBuffer_1_go = 33554722,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_FreqOutPulsatingBuffer_1_come = 2181038370,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_FreqOutPulsatingBuffer_1_go = 134218018,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_FreqOutPulsatingBuffer_1_come = 2281701666,
            /// <summary>
        /// <c>On-board storage: Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics.TDAT 6200/6700: Verify content of TDAT is intended. Press &apos;YES&apos; if intended or replace storage device.</c> </summary>
            Failure_MemoryContentErrorDAT_1_go = 16777583,
            /// <summary>
        /// <c>On-board storage: Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics.TDAT 6200/6700: Verify content of TDAT is intended. Press &apos;YES&apos; if intended or replace storage device.</c> </summary>
            Failure_MemoryContentErrorDAT_1_come = 2164261231,
            /// <summary>
        /// <c>Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics</c> </summary>
            NotCategorized_MemoryContentErrorDAT_1_go = 536871279,
            /// <summary>
        /// <c>Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics</c> </summary>
            NotCategorized_MemoryContentErrorDAT_1_come = 2684354927,
            /// <summary>
        /// <c>Simulation! / On-board storage: Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics.TDAT 6200/6700: Verify content of TDAT is intended. Press &apos;YES&apos; if intended or replace storage device.</c> </summary>
            Sim_Failure_MemoryContentErrorDAT_1_go = 25166191,
            /// <summary>
        /// <c>Simulation! / On-board storage: Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics.TDAT 6200/6700: Verify content of TDAT is intended. Press &apos;YES&apos; if intended or replace storage device.</c> </summary>
            Sim_Failure_MemoryContentErrorDAT_1_come = 2172649839,
            /// <summary>
        /// <c>Simulation! / Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics</c> </summary>
            Sim_NotCategorized_MemoryContentErrorDAT_1_go = 545259887,
            /// <summary>
        /// <c>Simulation! / Perform reload the last configuration or factory configuration of the sensor electronics. If error message remains replace sensor electronics</c> </summary>
            Sim_NotCategorized_MemoryContentErrorDAT_1_come = 2692743535,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem field conditions, check fulfillment of field condition in relation to user manual</c> </summary>
            Out_of_specification_FlowMonitoring_1_go = 134217873,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem field conditions, check fulfillment of field condition in relation to user manual</c> </summary>
            Out_of_specification_FlowMonitoring_1_come = 2281701521,
            /// <summary>
        /// <c>Sensor without interruption have to fulfill specific field condition. Check wiring and flowing medium.</c> </summary>
            NotCategorized_FlowMonitoring_1_go = 536871057,
            /// <summary>
        /// <c>Sensor without interruption have to fulfill specific field condition. Check wiring and flowing medium.</c> </summary>
            NotCategorized_FlowMonitoring_1_come = 2684354705,
            /// <summary>
        /// <c>Simulation! / Sensor might be out of specification due to extrem field conditions, check fulfillment of field condition in relation to user manual</c> </summary>
            Sim_Out_of_specification_FlowMonitoring_1_go = 142606481,
            /// <summary>
        /// <c>Simulation! / Sensor might be out of specification due to extrem field conditions, check fulfillment of field condition in relation to user manual</c> </summary>
            Sim_Out_of_specification_FlowMonitoring_1_come = 2290090129,
            /// <summary>
        /// <c>Simulation! / Sensor without interruption have to fulfill specific field condition. Check wiring and flowing medium.</c> </summary>
            Sim_NotCategorized_FlowMonitoring_1_go = 545259665,
            /// <summary>
        /// <c>Simulation! / Sensor without interruption have to fulfill specific field condition. Check wiring and flowing medium.</c> </summary>
            Sim_NotCategorized_FlowMonitoring_1_come = 2692743313,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ElecTempTooLow_1_go = 16777409,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ElecTempTooLow_1_come = 2164261057,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ElecTempTooLow_1_go = 536871105,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ElecTempTooLow_1_come = 2684354753,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ElecTempTooLow_1_go = 25166017,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ElecTempTooLow_1_come = 2172649665,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ElecTempTooLow_1_go = 545259713,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ElecTempTooLow_1_come = 2692743361,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_ElecTempTooLow_1_go = 67109057,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_ElecTempTooLow_1_come = 2214592705,
            /// <summary>
        /// <c>Simulation! / Adjust, change fluid temperature</c> </summary>
            Sim_Maintenance_ElecTempTooLow_1_go = 75497665,
            /// <summary>
        /// <c>Simulation! / Adjust, change fluid temperature</c> </summary>
            Sim_Maintenance_ElecTempTooLow_1_come = 2222981313,
            /// <summary>
        /// <c>Adjust, change fluid temperature</c> </summary>
            Check_ElecTempTooLow_1_go = 33554625,
            /// <summary>
        /// <c>Adjust, change fluid temperature</c> </summary>
            Check_ElecTempTooLow_1_come = 2181038273,
            /// <summary>
        /// <c>Simulation! / Adjust, change fluid temperature</c> </summary>
            Sim_Check_ElecTempTooLow_1_go = 41943233,
            /// <summary>
        /// <c>Simulation! / Adjust, change fluid temperature</c> </summary>
            Sim_Check_ElecTempTooLow_1_come = 2189426881,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_ElecTempTooLow_1_go = 134217921,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Out_of_specification_ElecTempTooLow_1_come = 2281701569,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_ElecTempTooLow_1_go = 142606529,
            /// <summary>
        /// <c>Simulation! / Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Sim_Out_of_specification_ElecTempTooLow_1_come = 2290090177,
            /// <summary>
        /// <c>Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            Failure_CoilSymmetry_1_go = 16777556,
            /// <summary>
        /// <c>Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            Failure_CoilSymmetry_1_come = 2164261204,
            /// <summary>
        /// <c>Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            NotCategorized_CoilSymmetry_1_go = 536871252,
            /// <summary>
        /// <c>Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            NotCategorized_CoilSymmetry_1_come = 2684354900,
            /// <summary>
        /// <c>Simulation! / Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            Sim_Failure_CoilSymmetry_1_go = 25166164,
            /// <summary>
        /// <c>Simulation! / Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            Sim_Failure_CoilSymmetry_1_come = 2172649812,
            /// <summary>
        /// <c>Simulation! / Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            Sim_NotCategorized_CoilSymmetry_1_go = 545259860,
            /// <summary>
        /// <c>Simulation! / Check coil impedance measurement. Replace sensor in case error remains.</c> </summary>
            Sim_NotCategorized_CoilSymmetry_1_come = 2692743508,
            /// <summary>
        /// <c>Schedule maintenance (calibration) for this sensor. When implemented this maintenance activity can be the cause of this event and may not require any additional action. Otherwise additional investigation is required.</c> </summary>
            Maintenance_CoilSymmetry_1_go = 67109204,
            /// <summary>
        /// <c>Schedule maintenance (calibration) for this sensor. When implemented this maintenance activity can be the cause of this event and may not require any additional action. Otherwise additional investigation is required.</c> </summary>
            Maintenance_CoilSymmetry_1_come = 2214592852,
            /// <summary>
        /// <c>Simulation! / Schedule maintenance (calibration) for this sensor. When implemented this maintenance activity can be the cause of this event and may not require any additional action. Otherwise additional investigation is required.</c> </summary>
            Sim_Maintenance_CoilSymmetry_1_go = 75497812,
            /// <summary>
        /// <c>Simulation! / Schedule maintenance (calibration) for this sensor. When implemented this maintenance activity can be the cause of this event and may not require any additional action. Otherwise additional investigation is required.</c> </summary>
            Sim_Maintenance_CoilSymmetry_1_come = 2222981460,
            /// <summary>
        /// <c>Check coil impedance measurement</c> </summary>
            Check_CoilSymmetry_1_go = 33554772,
            /// <summary>
        /// <c>Check coil impedance measurement</c> </summary>
            Check_CoilSymmetry_1_come = 2181038420,
            /// <summary>
        /// <c>Simulation! / Check coil impedance measurement</c> </summary>
            Sim_Check_CoilSymmetry_1_go = 41943380,
            /// <summary>
        /// <c>Simulation! / Check coil impedance measurement</c> </summary>
            Sim_Check_CoilSymmetry_1_come = 2189427028,
            /// <summary>
        /// <c>Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Out_of_specification_CoilSymmetry_1_go = 134218068,
            /// <summary>
        /// <c>Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Out_of_specification_CoilSymmetry_1_come = 2281701716,
            /// <summary>
        /// <c>Simulation! / Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Sim_Out_of_specification_CoilSymmetry_1_go = 142606676,
            /// <summary>
        /// <c>Simulation! / Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Sim_Out_of_specification_CoilSymmetry_1_come = 2290090324,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            Failure_Reserved2_1_go = 16777490,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            Failure_Reserved2_1_come = 2164261138,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            NotCategorized_Reserved2_1_go = 536871186,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            NotCategorized_Reserved2_1_come = 2684354834,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            Sim_Failure_Reserved2_1_go = 25166098,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            Sim_Failure_Reserved2_1_come = 2172649746,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            Sim_NotCategorized_Reserved2_1_go = 545259794,
            /// <summary>
        /// <c>Reserved..</c> </summary>
            Sim_NotCategorized_Reserved2_1_come = 2692743442,
            /// <summary>
        /// <c>Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            Failure_IOMFailureCurrent_1_go = 16777365,
            /// <summary>
        /// <c>Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            Failure_IOMFailureCurrent_1_come = 2164261013,
            /// <summary>
        /// <c>Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            NotCategorized_IOMFailureCurrent_1_go = 536871061,
            /// <summary>
        /// <c>Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            NotCategorized_IOMFailureCurrent_1_come = 2684354709,
            /// <summary>
        /// <c>Simulation! / Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            Sim_Failure_IOMFailureCurrent_1_go = 25165973,
            /// <summary>
        /// <c>Simulation! / Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            Sim_Failure_IOMFailureCurrent_1_come = 2172649621,
            /// <summary>
        /// <c>Simulation! / Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            Sim_NotCategorized_IOMFailureCurrent_1_go = 545259669,
            /// <summary>
        /// <c>Simulation! / Check configuration status, exchange IO module (if equipped) SCP if error message remains.</c> </summary>
            Sim_NotCategorized_IOMFailureCurrent_1_come = 2692743317,
            /// <summary>
            /// <c>Reload sensor configuration. If error message remains replace sensor.</c> 
            /// </summary>
            Failure_MemoryContentErrorSensor_1_go = 16777376,
            /// <summary>
        /// <c>Reload sensor configuration. If error message remains replace sensor.</c> </summary>
            Failure_MemoryContentErrorSensor_1_come = 2164261024,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            NotCategorized_MemoryContentErrorSensor_1_go = 536871072,
            /// <summary>
        /// <c>Replace sensor</c> </summary>
            NotCategorized_MemoryContentErrorSensor_1_come = 2684354720,
            /// <summary>
        /// <c>Simulation! / Reload sensor configuration. If error message remains replace sensor.</c> </summary>
            Sim_Failure_MemoryContentErrorSensor_1_go = 25165984,
            /// <summary>
        /// <c>Simulation! / Reload sensor configuration. If error message remains replace sensor.</c> </summary>
            Sim_Failure_MemoryContentErrorSensor_1_come = 2172649632,
            /// <summary>
        /// <c>Simulation! / Replace sensor</c> </summary>
            Sim_NotCategorized_MemoryContentErrorSensor_1_go = 545259680,
            /// <summary>
        /// <c>Simulation! / Replace sensor</c> </summary>
            Sim_NotCategorized_MemoryContentErrorSensor_1_come = 2692743328,
            /// <summary>
        /// <c>Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            Check_ElectrodeCleaningCircuitry_1_go = 33554778,
            /// <summary>
        /// <c>Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            Check_ElectrodeCleaningCircuitry_1_come = 2181038426,
            /// <summary>
        /// <c>Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            NotCategorized_ElectrodeCleaningCircuitry_1_go = 536871258,
            /// <summary>
        /// <c>Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            NotCategorized_ElectrodeCleaningCircuitry_1_come = 2684354906,
            /// <summary>
        /// <c>Simulation! / Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            Sim_Check_ElectrodeCleaningCircuitry_1_go = 41943386,
            /// <summary>
        /// <c>Simulation! / Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            Sim_Check_ElectrodeCleaningCircuitry_1_come = 2189427034,
            /// <summary>
        /// <c>Simulation! / Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            Sim_NotCategorized_ElectrodeCleaningCircuitry_1_go = 545259866,
            /// <summary>
        /// <c>Simulation! / Verify cleaning pulses are enabled. Replace sensor if error remains.</c> </summary>
            Sim_NotCategorized_ElectrodeCleaningCircuitry_1_come = 2692743514,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_MemoryContentErrorEventList_1 = 268435613,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationFlow_1_go = 33554579,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationFlow_1_come = 2181038227,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationFlow_1_go = 536871059,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationFlow_1_come = 2684354707,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationFlow_1_go = 41943187,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationFlow_1_come = 2189426835,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationFlow_1_go = 545259667,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationFlow_1_come = 2692743315,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_IOLivePingError_1 = 268435734,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationStateOut_1_go = 33554575,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_SimulationStateOut_1_come = 2181038223,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationStateOut_1_go = 536871055,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_SimulationStateOut_1_come = 2684354703,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationStateOut_1_go = 41943183,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_SimulationStateOut_1_come = 2189426831,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationStateOut_1_go = 545259663,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_SimulationStateOut_1_come = 2692743311,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ParaDownloadVerificationActive_1_go = 33554536,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ParaDownloadVerificationActive_1_come = 2181038184,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ParaDownloadVerificationActive_1_go = 536871016,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ParaDownloadVerificationActive_1_come = 2684354664,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_ParaDownloadVerificationActive_1_go = 41943144,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_ParaDownloadVerificationActive_1_come = 2189426792,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ParaDownloadVerificationActive_1_go = 545259624,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ParaDownloadVerificationActive_1_come = 2692743272,
            /// <summary>
        /// <c>Press &quot;YES&quot; to confirm reinitialisation. If error message remains replace converter electronic.</c> </summary>
            Failure_MemoryHardwareErrorPWD_1_go = 16777483,
            /// <summary>
        /// <c>Press &quot;YES&quot; to confirm reinitialisation. If error message remains replace converter electronic.</c> </summary>
            Failure_MemoryHardwareErrorPWD_1_come = 2164261131,
            /// <summary>
            /// Event number 267, from 536871179 - 536870912, the same as
            /// Failure_MemoryHardwareErrorPWD_1_go (16777483 - 16777216). If you change one entry,
            /// change the other to match.
            /// </summary>
            NotCategorized_MemoryHardwareErrorPWD_1_go = 536871179,
            /// <summary>
            /// The "come" form adds bit 31: 536871179 + 2147483648 = 2684354827.
            /// </summary>
            NotCategorized_MemoryHardwareErrorPWD_1_come = 2684354827,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_VerificationFailed_1 = 268435901,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Failure_IncompatibleHWConfiguration_1_go = 16777323,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Failure_IncompatibleHWConfiguration_1_come = 2164260971,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            NotCategorized_IncompatibleHWConfiguration_1_go = 536871019,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            NotCategorized_IncompatibleHWConfiguration_1_come = 2684354667,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Sim_Failure_IncompatibleHWConfiguration_1_go = 25165931,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Sim_Failure_IncompatibleHWConfiguration_1_come = 2172649579,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            Sim_NotCategorized_IncompatibleHWConfiguration_1_go = 545259627,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            Sim_NotCategorized_IncompatibleHWConfiguration_1_come = 2692743275,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_Reserved1_1_go = 16777450,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_Reserved1_1_come = 2164261098,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_Reserved1_1_go = 536871146,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_Reserved1_1_come = 2684354794,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_Reserved1_1_go = 25166058,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_Reserved1_1_come = 2172649706,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_Reserved1_1_go = 545259754,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_Reserved1_1_come = 2692743402,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_InputSignal_1_go = 16777265,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_InputSignal_1_come = 2164260913,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_InputSignal_1_go = 536870961,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_InputSignal_1_come = 2684354609,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_InputSignal_1_go = 25165873,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_InputSignal_1_come = 2172649521,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_InputSignal_1_go = 545259569,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_InputSignal_1_come = 2692743217,
            /// <summary>
        /// <c>Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            Failure_CoilNotStable_1_go = 16777499,
            /// <summary>
        /// <c>Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            Failure_CoilNotStable_1_come = 2164261147,
            /// <summary>
        /// <c>Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            NotCategorized_CoilNotStable_1_go = 536871195,
            /// <summary>
        /// <c>Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            NotCategorized_CoilNotStable_1_come = 2684354843,
            /// <summary>
        /// <c>Simulation! / Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            Sim_Failure_CoilNotStable_1_go = 25166107,
            /// <summary>
        /// <c>Simulation! / Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            Sim_Failure_CoilNotStable_1_come = 2172649755,
            /// <summary>
        /// <c>Simulation! / Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            Sim_NotCategorized_CoilNotStable_1_go = 545259803,
            /// <summary>
        /// <c>Simulation! / Check impedance of the sensor coils and the level of the sine wave with an the oscilloscope. If impedance  is out of the specified range replace sensor  for checking attach the scope at the coil connections of the drive card (on the transmitter! see User Manual)</c> </summary>
            Sim_NotCategorized_CoilNotStable_1_come = 2692743451,
            /// <summary>
        /// <c>Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Out_of_specification_ElectrodeAmplifierLinearity_1_go = 134218071,
            /// <summary>
        /// <c>Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Out_of_specification_ElectrodeAmplifierLinearity_1_come = 2281701719,
            /// <summary>
        /// <c>Check electrode cleaning is enabled. Replace sensor if error remains.</c> </summary>
            NotCategorized_ElectrodeAmplifierLinearity_1_go = 536871255,
            /// <summary>
        /// <c>Check electrode cleaning is enabled. Replace sensor if error remains.</c> </summary>
            NotCategorized_ElectrodeAmplifierLinearity_1_come = 2684354903,
            /// <summary>
        /// <c>Simulation! / Check electrode cleaning is enabled. Replace sensor if error remains.</c> </summary>
            Sim_Out_of_specification_ElectrodeAmplifierLinearity_1_go = 142606679,
            /// <summary>
        /// <c>Simulation! / Check electrode cleaning is enabled. Replace sensor if error remains.</c> </summary>
            Sim_Out_of_specification_ElectrodeAmplifierLinearity_1_come = 2290090327,
            /// <summary>
        /// <c>Simulation! / Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Sim_NotCategorized_ElectrodeAmplifierLinearity_1_go = 545259863,
            /// <summary>
        /// <c>Simulation! / Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Sim_NotCategorized_ElectrodeAmplifierLinearity_1_come = 2692743511,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ParaUploadActive_1_go = 33554540,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ParaUploadActive_1_come = 2181038188,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ParaUploadActive_1_go = 536871020,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ParaUploadActive_1_come = 2684354668,
            /// <summary>
        /// <c>Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module (if equipped) has to be replaced, or replace SCP</c> </summary>
            Failure_ReferenceVoltage_1_go = 16777497,
            /// <summary>
        /// <c>Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module (if equipped) has to be replaced, or replace SCP</c> </summary>
            Failure_ReferenceVoltage_1_come = 2164261145,
            /// <summary>
        /// <c>Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module has to be replaced. </c> </summary>
            NotCategorized_ReferenceVoltage_1_go = 536871193,
            /// <summary>
        /// <c>Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module has to be replaced. </c> </summary>
            NotCategorized_ReferenceVoltage_1_come = 2684354841,
            /// <summary>
        /// <c>Simulation! / Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module (if equipped) has to be replaced, or replace SCP</c> </summary>
            Sim_Failure_ReferenceVoltage_1_go = 25166105,
            /// <summary>
        /// <c>Simulation! / Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module (if equipped) has to be replaced, or replace SCP</c> </summary>
            Sim_Failure_ReferenceVoltage_1_come = 2172649753,
            /// <summary>
        /// <c>Simulation! / Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module has to be replaced. </c> </summary>
            Sim_NotCategorized_ReferenceVoltage_1_go = 545259801,
            /// <summary>
        /// <c>Simulation! / Check wirings: E2 shield is not connected to Pin 1 (or E3 shield) at Hart &amp; Service connector, IOM module has to be replaced. </c> </summary>
            Sim_NotCategorized_ReferenceVoltage_1_come = 2692743449,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DisplayBackupComparePerformed_1 = 268435645,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_ParameterReset_1 = 268435546,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_EPDAdjFail_1 = 268435807,
            /// <summary>
        /// <c>Check IO module (I/O COM) ,and if error message remains replace IO module</c> </summary>
            Failure_IODiagCommunicationError_1_go = 16777479,
            /// <summary>
        /// <c>Check IO module (I/O COM) ,and if error message remains replace IO module</c> </summary>
            Failure_IODiagCommunicationError_1_come = 2164261127,
            /// <summary>
        /// <c>Check IO module (I/O COM) ,and if error message remains replace IO module</c> </summary>
            NotCategorized_IODiagCommunicationError_1_go = 536871175,
            /// <summary>
        /// <c>Check IO module (I/O COM) ,and if error message remains replace IO module</c> </summary>
            NotCategorized_IODiagCommunicationError_1_come = 2684354823,
            /// <summary>
        /// <c>Simulation! / Check IO module (I/O COM)  ,and if error message remains replace IO module</c> </summary>
            Sim_Failure_IODiagCommunicationError_1_go = 25166087,
            /// <summary>
        /// <c>Simulation! / Check IO module (I/O COM)  ,and if error message remains replace IO module</c> </summary>
            Sim_Failure_IODiagCommunicationError_1_come = 2172649735,
            /// <summary>
        /// <c>Simulation! / Check IO module (I/O COM)  ,and if error message remains replace IO module</c> </summary>
            Sim_NotCategorized_IODiagCommunicationError_1_go = 545259783,
            /// <summary>
        /// <c>Simulation! / Check IO module (I/O COM)  ,and if error message remains replace IO module</c> </summary>
            Sim_NotCategorized_IODiagCommunicationError_1_come = 2692743431,
            /// <summary>
        /// <c>Perform default reset.If error message remains replace sensor electronics or converter electronics.</c> </summary>
            Maintenance_MemoryContentErrorReset_1_go = 67109090,
            /// <summary>
        /// <c>Perform default reset.If error message remains replace sensor electronics or converter electronics.</c> </summary>
            Maintenance_MemoryContentErrorReset_1_come = 2214592738,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_MemoryContentErrorReset_1_go = 536871138,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_MemoryContentErrorReset_1_come = 2684354786,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_VerificationPassed_1 = 268435900,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ReadBackCurrentIsWrongAlarm_1_go = 16777389,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ReadBackCurrentIsWrongAlarm_1_come = 2164261037,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ReadBackCurrentIsWrongAlarm_1_go = 536871085,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ReadBackCurrentIsWrongAlarm_1_come = 2684354733,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ReadBackCurrentIsWrongAlarm_1_go = 25165997,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ReadBackCurrentIsWrongAlarm_1_come = 2172649645,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ReadBackCurrentIsWrongAlarm_1_go = 545259693,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ReadBackCurrentIsWrongAlarm_1_come = 2692743341,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_RangeCurrentOut_1_go = 16777369,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_RangeCurrentOut_1_come = 2164261017,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_RangeCurrentOut_1_go = 536871065,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_RangeCurrentOut_1_come = 2684354713,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_RangeCurrentOut_1_go = 25165977,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_RangeCurrentOut_1_come = 2172649625,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_RangeCurrentOut_1_go = 545259673,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_RangeCurrentOut_1_come = 2692743321,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_RangeCurrentOut_1_go = 67109017,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_RangeCurrentOut_1_come = 2214592665,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_RangeCurrentOut_1_go = 75497625,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_RangeCurrentOut_1_come = 2222981273,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_RangeCurrentOut_1_go = 33554585,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_RangeCurrentOut_1_come = 2181038233,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_RangeCurrentOut_1_go = 41943193,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_RangeCurrentOut_1_come = 2189426841,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_RangeCurrentOut_1_go = 134217881,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_RangeCurrentOut_1_come = 2281701529,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_RangeCurrentOut_1_go = 142606489,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_RangeCurrentOut_1_come = 2290090137,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Failure_IncompatibleSWConfiguration_1_go = 16777319,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Failure_IncompatibleSWConfiguration_1_come = 2164260967,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            NotCategorized_IncompatibleSWConfiguration_1_go = 536871015,
            /// <summary>
        /// <c>Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            NotCategorized_IncompatibleSWConfiguration_1_come = 2684354663,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Sim_Failure_IncompatibleSWConfiguration_1_go = 25165927,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace drive electronics and verify again.</c> </summary>
            Sim_Failure_IncompatibleSWConfiguration_1_come = 2172649575,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            Sim_NotCategorized_IncompatibleSWConfiguration_1_go = 545259623,
            /// <summary>
        /// <c>Simulation! / Verify the coil current reference is correct for the application.  Try to set the tube full with process fluid. Replace sensor electronic and verify again.</c> </summary>
            Sim_NotCategorized_IncompatibleSWConfiguration_1_come = 2692743271,
            /// <summary>
        /// <c>Check electrode connection and wiring</c> </summary>
            Failure_Electrode2Potential_1_go = 16777564,
            /// <summary>
        /// <c>Check electrode connection and wiring</c> </summary>
            Failure_Electrode2Potential_1_come = 2164261212,
            /// <summary>
            /// Event number 348, one above Electrode1Potential's 347.
            /// Failure_Electrode2Potential_1_go is 16777216 + 348 = 16777564. Two events must never
            /// share an event number.
            /// </summary>
            NotCategorized_Electrode2Potential_1_go = 536871260,
            /// <summary>
            /// Adding bit 31 gives 536871260 + 2147483648 = 2684354908.
            /// </summary>
            NotCategorized_Electrode2Potential_1_come = 2684354908,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DisplayBackupRestorePerformed_1 = 268435642,
            /// <summary>
        /// <c>Simulation storage disabled. Scanning barcode not possible. If error message continues reconnect the sensor cable, replace display module or sensor electronics.</c> </summary>
            Check_DiagnosticSimulation_1_go = 33554782,
            /// <summary>
        /// <c>Simulation storage disabled. Scanning barcode not possible. If error message continues reconnect the sensor cable, replace display module or sensor electronics.</c> </summary>
            Check_DiagnosticSimulation_1_come = 2181038430,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_DiagnosticSimulation_1_go = 536871262,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_DiagnosticSimulation_1_come = 2684354910,
            /// <summary>
        /// <c>Simulation! / Simulation storage disabled. Scanning barcode not possible. If error message continues reconnect the sensor cable, replace display module or sensor electronics.</c> </summary>
            Sim_Check_DiagnosticSimulation_1_go = 41943390,
            /// <summary>
        /// <c>Simulation! / Simulation storage disabled. Scanning barcode not possible. If error message continues reconnect the sensor cable, replace display module or sensor electronics.</c> </summary>
            Sim_Check_DiagnosticSimulation_1_come = 2189427038,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_DiagnosticSimulation_1_go = 545259870,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_DiagnosticSimulation_1_come = 2692743518,
            /// <summary>
        /// <c>Replace converter electronics.</c> </summary>
            Failure_LPKErrorMBIsDetected_1_go = 16777343,
            /// <summary>
        /// <c>Replace converter electronics.</c> </summary>
            Failure_LPKErrorMBIsDetected_1_come = 2164260991,
            /// <summary>
        /// <c>Replace converter electronics.</c> </summary>
            NotCategorized_LPKErrorMBIsDetected_1_go = 536871039,
            /// <summary>
        /// <c>Replace converter electronics.</c> </summary>
            NotCategorized_LPKErrorMBIsDetected_1_come = 2684354687,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_VerificationFailSensor_1 = 268435917,
            /// <summary>
        /// <c>Perform default reset.If error message remains replace sensor electronics or converter electronics.</c> </summary>
            Failure_MemoryContentErrorPWD_1_go = 16777441,
            /// <summary>
        /// <c>Perform default reset.If error message remains replace sensor electronics or converter electronics.</c> </summary>
            Failure_MemoryContentErrorPWD_1_come = 2164261089,
            /// <summary>
        /// <c>Perform default reset.If error message remains replace sensor electronics.</c> </summary>
            NotCategorized_MemoryContentErrorPWD_1_go = 536871137,
            /// <summary>
        /// <c>Perform default reset.If error message remains replace sensor electronics.</c> </summary>
            NotCategorized_MemoryContentErrorPWD_1_come = 2684354785,
            /// <summary>
        /// <c>Simulation! / Perform default reset.If error message remains replace sensor electronics or converter electronics.</c> </summary>
            Sim_Failure_MemoryContentErrorPWD_1_go = 25166049,
            /// <summary>
        /// <c>Simulation! / Perform default reset.If error message remains replace sensor electronics or converter electronics.</c> </summary>
            Sim_Failure_MemoryContentErrorPWD_1_come = 2172649697,
            /// <summary>
        /// <c>Simulation! / Perform default reset.If error message remains replace sensor electronics.</c> </summary>
            Sim_NotCategorized_MemoryContentErrorPWD_1_go = 545259745,
            /// <summary>
        /// <c>Simulation! / Perform default reset.If error message remains replace sensor electronics.</c> </summary>
            Sim_NotCategorized_MemoryContentErrorPWD_1_come = 2692743393,
            /// <summary>
        /// <c>Check electrode connection and wiring. Replace sensor in case error remains.</c> </summary>
            Failure_DifferenceVoltage_1_go = 16777565,
            /// <summary>
        /// <c>Check electrode connection and wiring. Replace sensor in case error remains.</c> </summary>
            Failure_DifferenceVoltage_1_come = 2164261213,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_DifferenceVoltage_1_go = 536871261,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_DifferenceVoltage_1_come = 2684354909,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            Failure_LastParaDownloadNotSuccessful_1_go = 16777355,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            Failure_LastParaDownloadNotSuccessful_1_come = 2164261003,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            NotCategorized_LastParaDownloadNotSuccessful_1_go = 536871051,
            /// <summary>
        /// <c>Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            NotCategorized_LastParaDownloadNotSuccessful_1_come = 2684354699,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            Sim_Failure_LastParaDownloadNotSuccessful_1_go = 25165963,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            Sim_Failure_LastParaDownloadNotSuccessful_1_come = 2172649611,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            Sim_NotCategorized_LastParaDownloadNotSuccessful_1_go = 545259659,
            /// <summary>
        /// <c>Simulation! / Perform ParaDownload or ParaUpload again, and carefully read and confirm all displayed Messages. Check and if necessary adjust download settingin the device tool i.e. settings &lt;&gt; System (ctrl+s &lt;&gt; General: Transfer all shown parameters)</c> </summary>
            Sim_NotCategorized_LastParaDownloadNotSuccessful_1_come = 2692743307,
            /// <summary>
        /// <c>Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Out_of_specification_ElectrodeAmplifierNoise_1_go = 134218072,
            /// <summary>
        /// <c>Sensor is out of specification. Follow instructions given in User Manual to adjust external causes as e.g. solid build up on electrodes or flow tube wall. Check fulfillment of field condition in relation to user manual. Replace sensor if all action related to field condition are fulfilled.</c> </summary>
            Out_of_specification_ElectrodeAmplifierNoise_1_come = 2281701720,
            /// <summary>
            /// Event number 344 with the NotCategorized bit: 536870912 + 344 = 536871256. This
            /// matches Out_of_specification_ElectrodeAmplifierNoise_1_go, which is 134217728 + 344.
            /// </summary>
            NotCategorized_ElectrodeAmplifierNoise_1_go = 536871256,
            /// <summary>
            /// The "come" value is 536871256 + 2147483648 = 2684354904. The values are unique, so a
            /// numeric lookup finds exactly one member.
            /// </summary>
            NotCategorized_ElectrodeAmplifierNoise_1_come = 2684354904,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_DisplayUserLevelChanged_1 = 268435712,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_VerificationActive_1_go = 33554926,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_VerificationActive_1_come = 2181038574,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_VerificationActive_1_go = 536871406,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_VerificationActive_1_come = 2684355054,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_VerificationActive_1_go = 41943534,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_VerificationActive_1_come = 2189427182,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_VerificationActive_1_go = 545260014,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_VerificationActive_1_come = 2692743662,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_PowerOn_1 = 268435545,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_FluidTempTooLow_1_go = 16777414,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_FluidTempTooLow_1_come = 2164261062,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_FluidTempTooLow_1_go = 536871110,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_FluidTempTooLow_1_come = 2684354758,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_FluidTempTooLow_1_go = 25166022,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_FluidTempTooLow_1_come = 2172649670,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_FluidTempTooLow_1_go = 545259718,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_FluidTempTooLow_1_come = 2692743366,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_FluidTempTooLow_1_go = 67109062,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_FluidTempTooLow_1_come = 2214592710,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_FluidTempTooLow_1_go = 75497670,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_FluidTempTooLow_1_come = 2222981318,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_FluidTempTooLow_1_go = 33554630,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_FluidTempTooLow_1_come = 2181038278,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_FluidTempTooLow_1_go = 41943238,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_FluidTempTooLow_1_come = 2189426886,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_FluidTempTooLow_1_go = 134217926,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Out_of_specification_FluidTempTooLow_1_come = 2281701574,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_FluidTempTooLow_1_go = 142606534,
            /// <summary>
        /// <c>Simulation! / Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Sim_Out_of_specification_FluidTempTooLow_1_come = 2290090182,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ElecTempTooHigh_1_go = 16777411,
            /// <summary>
            /// No remedy information
            /// </summary>
            Failure_ElecTempTooHigh_1_come = 2164261059,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ElecTempTooHigh_1_go = 536871107,
            /// <summary>
            /// No remedy information
            /// </summary>
            NotCategorized_ElecTempTooHigh_1_come = 2684354755,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ElecTempTooHigh_1_go = 25166019,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Failure_ElecTempTooHigh_1_come = 2172649667,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ElecTempTooHigh_1_go = 545259715,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_NotCategorized_ElecTempTooHigh_1_come = 2692743363,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_ElecTempTooHigh_1_go = 67109059,
            /// <summary>
            /// No remedy information
            /// </summary>
            Maintenance_ElecTempTooHigh_1_come = 2214592707,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_ElecTempTooHigh_1_go = 75497667,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Maintenance_ElecTempTooHigh_1_come = 2222981315,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ElecTempTooHigh_1_go = 33554627,
            /// <summary>
            /// No remedy information
            /// </summary>
            Check_ElecTempTooHigh_1_come = 2181038275,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_ElecTempTooHigh_1_go = 41943235,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Check_ElecTempTooHigh_1_come = 2189426883,
            /// <summary>
            /// No remedy information
            /// </summary>
            Out_of_specification_ElecTempTooHigh_1_go = 134217923,
            /// <summary>
        /// <c>Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Out_of_specification_ElecTempTooHigh_1_come = 2281701571,
            /// <summary>
            /// No remedy information
            /// </summary>
            Sim_Out_of_specification_ElecTempTooHigh_1_go = 142606531,
            /// <summary>
        /// <c>Simulation! / Sensor might be out of specification due to extrem temperature conditions - follow instructions given in User Manual to fix external causes like: Adjust, change fluid temperature, pressure or velocity to ensure sensor is always operated within its specifications.</c> </summary>
            Sim_Out_of_specification_ElecTempTooHigh_1_come = 2290090179,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_FirmwareChange_1 = 268435791,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_HistoryReset_1 = 268435607,
            /// <summary>
            /// No remedy information
            /// </summary>
            Information_WrongWebserverLogin_1 = 268435817,
            /// <summary>
        /// <c>Replace electronics</c> </summary>
            Failure_CoilOpen_1_go = 16777500,
            /// <summary>
        /// <c>Replace electronics</c> </summary>
            Failure_CoilOpen_1_come = 2164261148,
            /// <summary>
        /// <c>Replace electronics</c> </summary>
            NotCategorized_CoilOpen_1_go = 536871196,
            /// <summary>
        /// <c>Replace electronics</c> </summary>
            NotCategorized_CoilOpen_1_come = 2684354844,
            /// <summary>
        /// <c>Simulation! / Replace electronics</c> </summary>
            Sim_Failure_CoilOpen_1_go = 25166108,
            /// <summary>
        /// <c>Simulation! / Replace electronics</c> </summary>
            Sim_Failure_CoilOpen_1_come = 2172649756,
            /// <summary>
        /// <c>Simulation! / Replace electronics</c> </summary>
            Sim_NotCategorized_CoilOpen_1_go = 545259804,
            /// <summary>
        /// <c>Simulation! / Replace electronics</c> </summary>
            Sim_NotCategorized_CoilOpen_1_come = 2692743452,
            /// <summary>
        /// <c>Restart device and verify full functional performance</c> </summary>
            Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 16777312,
            /// <summary>
        /// <c>Restart device and verify full functional performance</c> </summary>
            Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2164260960,
            /// <summary>
        /// <c>Restart device and verify full functional performance</c> </summary>
            NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 536871008,
            /// <summary>
        /// <c>Restart device and verify full functional performance</c> </summary>
            NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2684354656,
            /// <summary>
        /// <c>Simulation! / Restart device and verify full functional performance</c> </summary>
            Sim_Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 25165920,
            /// <summary>
        /// <c>Simulation! / Restart device and verify full functional performance</c> </summary>
            Sim_Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2172649568,
            /// <summary>
        /// <c>Simulation! / Restart device and verify full functional performance</c> </summary>
            Sim_NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 545259616,
            /// <summary>
        /// <c>Simulation! / Restart device and verify full functional performance</c> </summary>
            Sim_NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2692743264
        }
        #endregion
    }
}
