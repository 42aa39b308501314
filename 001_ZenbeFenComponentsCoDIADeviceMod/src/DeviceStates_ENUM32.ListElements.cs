namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    
    
    /// <summary>
    /// This enumeration class is ment to be used in your module code for filling up all the EDD simulation
    /// enumerations. You can get the used enumeration list by using the EnumList-property. The enumeration list
    ///  comes from all in the device firmware defined enumerations. Enumeration values are shown as comments.
    /// 
    /// </summary>
    public partial class DeviceStates_ENUM32 : global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.IEDDEnumerationListProvider {
        
        public enum DeviceStates_ENUM32_List : uint {
            
            /// <summary>
            /// Value: 0x100014B
            /// </summary>
            Failure_UnknownError_1_go = 16777547U,
            
            /// <summary>
            /// Value: 0x8100014B
            /// </summary>
            Failure_UnknownError_1_come = 2164261195U,
            
            /// <summary>
            /// Value: 0x2000014B
            /// </summary>
            NotCategorized_UnknownError_1_go = 536871243U,
            
            /// <summary>
            /// Value: 0xA000014B
            /// </summary>
            NotCategorized_UnknownError_1_come = 2684354891U,
            
            /// <summary>
            /// Value: 0x180014B
            /// </summary>
            Sim_Failure_UnknownError_1_go = 25166155U,
            
            /// <summary>
            /// Value: 0x8180014B
            /// </summary>
            Sim_Failure_UnknownError_1_come = 2172649803U,
            
            /// <summary>
            /// Value: 0x2080014B
            /// </summary>
            Sim_NotCategorized_UnknownError_1_go = 545259851U,
            
            /// <summary>
            /// Value: 0xA080014B
            /// </summary>
            Sim_NotCategorized_UnknownError_1_come = 2692743499U,
            
            /// <summary>
            /// Value: 0x1000121
            /// </summary>
            Failure_PulseOutPulsatingBuffer_1_go = 16777505U,
            
            /// <summary>
            /// Value: 0x81000121
            /// </summary>
            Failure_PulseOutPulsatingBuffer_1_come = 2164261153U,
            
            /// <summary>
            /// Value: 0x20000121
            /// </summary>
            NotCategorized_PulseOutPulsatingBuffer_1_go = 536871201U,
            
            /// <summary>
            /// Value: 0xA0000121
            /// </summary>
            NotCategorized_PulseOutPulsatingBuffer_1_come = 2684354849U,
            
            /// <summary>
            /// Value: 0x4000121
            /// </summary>
            Maintenance_PulseOutPulsatingBuffer_1_go = 67109153U,
            
            /// <summary>
            /// Value: 0x84000121
            /// </summary>
            Maintenance_PulseOutPulsatingBuffer_1_come = 2214592801U,
            
            /// <summary>
            /// Value: 0x2000121
            /// </summary>
            Check_PulseOutPulsatingBuffer_1_go = 33554721U,
            
            /// <summary>
            /// Value: 0x82000121
            /// </summary>
            Check_PulseOutPulsatingBuffer_1_come = 2181038369U,
            
            /// <summary>
            /// Value: 0x8000121
            /// </summary>
            Out_of_specification_PulseOutPulsatingBuffer_1_go = 134218017U,
            
            /// <summary>
            /// Value: 0x88000121
            /// </summary>
            Out_of_specification_PulseOutPulsatingBuffer_1_come = 2281701665U,
            
            /// <summary>
            /// Value: 0x1000018E
            /// </summary>
            Information_CdiUserLevelChanged_1 = 268435854U,
            
            /// <summary>
            /// Value: 0x1000005B
            /// </summary>
            Information_ParameterChanged_1 = 268435547U,
            
            /// <summary>
            /// Value: 0x100007C
            /// </summary>
            Failure_ROMDefectOnMB_1_go = 16777340U,
            
            /// <summary>
            /// Value: 0x8100007C
            /// </summary>
            Failure_ROMDefectOnMB_1_come = 2164260988U,
            
            /// <summary>
            /// Value: 0x2000007C
            /// </summary>
            NotCategorized_ROMDefectOnMB_1_go = 536871036U,
            
            /// <summary>
            /// Value: 0xA000007C
            /// </summary>
            NotCategorized_ROMDefectOnMB_1_come = 2684354684U,
            
            /// <summary>
            /// Value: 0x180007C
            /// </summary>
            Sim_Failure_ROMDefectOnMB_1_go = 25165948U,
            
            /// <summary>
            /// Value: 0x8180007C
            /// </summary>
            Sim_Failure_ROMDefectOnMB_1_come = 2172649596U,
            
            /// <summary>
            /// Value: 0x2080007C
            /// </summary>
            Sim_NotCategorized_ROMDefectOnMB_1_go = 545259644U,
            
            /// <summary>
            /// Value: 0xA080007C
            /// </summary>
            Sim_NotCategorized_ROMDefectOnMB_1_come = 2692743292U,
            
            /// <summary>
            /// Value: 0x200000E
            /// </summary>
            Check_SimulationCurrentOutput_1_go = 33554446U,
            
            /// <summary>
            /// Value: 0x8200000E
            /// </summary>
            Check_SimulationCurrentOutput_1_come = 2181038094U,
            
            /// <summary>
            /// Value: 0x2000000E
            /// </summary>
            NotCategorized_SimulationCurrentOutput_1_go = 536870926U,
            
            /// <summary>
            /// Value: 0xA000000E
            /// </summary>
            NotCategorized_SimulationCurrentOutput_1_come = 2684354574U,
            
            /// <summary>
            /// Value: 0x280000E
            /// </summary>
            Sim_Check_SimulationCurrentOutput_1_go = 41943054U,
            
            /// <summary>
            /// Value: 0x8280000E
            /// </summary>
            Sim_Check_SimulationCurrentOutput_1_come = 2189426702U,
            
            /// <summary>
            /// Value: 0x2080000E
            /// </summary>
            Sim_NotCategorized_SimulationCurrentOutput_1_go = 545259534U,
            
            /// <summary>
            /// Value: 0xA080000E
            /// </summary>
            Sim_NotCategorized_SimulationCurrentOutput_1_come = 2692743182U,
            
            /// <summary>
            /// Value: 0x100016D
            /// </summary>
            Failure_MemoryHardwareErrorDAT_1_go = 16777581U,
            
            /// <summary>
            /// Value: 0x8100016D
            /// </summary>
            Failure_MemoryHardwareErrorDAT_1_come = 2164261229U,
            
            /// <summary>
            /// Value: 0x2000016D
            /// </summary>
            NotCategorized_MemoryHardwareErrorDAT_1_go = 536871277U,
            
            /// <summary>
            /// Value: 0xA000016D
            /// </summary>
            NotCategorized_MemoryHardwareErrorDAT_1_come = 2684354925U,
            
            /// <summary>
            /// Value: 0x180016D
            /// </summary>
            Sim_Failure_MemoryHardwareErrorDAT_1_go = 25166189U,
            
            /// <summary>
            /// Value: 0x8180016D
            /// </summary>
            Sim_Failure_MemoryHardwareErrorDAT_1_come = 2172649837U,
            
            /// <summary>
            /// Value: 0x2080016D
            /// </summary>
            Sim_NotCategorized_MemoryHardwareErrorDAT_1_go = 545259885U,
            
            /// <summary>
            /// Value: 0xA080016D
            /// </summary>
            Sim_NotCategorized_MemoryHardwareErrorDAT_1_come = 2692743533U,
            
            /// <summary>
            /// Value: 0x1000149
            /// </summary>
            Failure_ISMDiagCommunicationError_1_go = 16777545U,
            
            /// <summary>
            /// Value: 0x81000149
            /// </summary>
            Failure_ISMDiagCommunicationError_1_come = 2164261193U,
            
            /// <summary>
            /// Value: 0x20000149
            /// </summary>
            NotCategorized_ISMDiagCommunicationError_1_go = 536871241U,
            
            /// <summary>
            /// Value: 0xA0000149
            /// </summary>
            NotCategorized_ISMDiagCommunicationError_1_come = 2684354889U,
            
            /// <summary>
            /// Value: 0x1800149
            /// </summary>
            Sim_Failure_ISMDiagCommunicationError_1_go = 25166153U,
            
            /// <summary>
            /// Value: 0x81800149
            /// </summary>
            Sim_Failure_ISMDiagCommunicationError_1_come = 2172649801U,
            
            /// <summary>
            /// Value: 0x20800149
            /// </summary>
            Sim_NotCategorized_ISMDiagCommunicationError_1_go = 545259849U,
            
            /// <summary>
            /// Value: 0xA0800149
            /// </summary>
            Sim_NotCategorized_ISMDiagCommunicationError_1_come = 2692743497U,
            
            /// <summary>
            /// Value: 0x100003C
            /// </summary>
            Failure_ElectronicInitialization_1_go = 16777276U,
            
            /// <summary>
            /// Value: 0x8100003C
            /// </summary>
            Failure_ElectronicInitialization_1_come = 2164260924U,
            
            /// <summary>
            /// Value: 0x2000003C
            /// </summary>
            NotCategorized_ElectronicInitialization_1_go = 536870972U,
            
            /// <summary>
            /// Value: 0xA000003C
            /// </summary>
            NotCategorized_ElectronicInitialization_1_come = 2684354620U,
            
            /// <summary>
            /// Value: 0x180003C
            /// </summary>
            Sim_Failure_ElectronicInitialization_1_go = 25165884U,
            
            /// <summary>
            /// Value: 0x8180003C
            /// </summary>
            Sim_Failure_ElectronicInitialization_1_come = 2172649532U,
            
            /// <summary>
            /// Value: 0x2080003C
            /// </summary>
            Sim_NotCategorized_ElectronicInitialization_1_go = 545259580U,
            
            /// <summary>
            /// Value: 0xA080003C
            /// </summary>
            Sim_NotCategorized_ElectronicInitialization_1_come = 2692743228U,
            
            /// <summary>
            /// Value: 0x1000080
            /// </summary>
            Failure_CriticalSWIsModifiedWithoutPermit_1_go = 16777344U,
            
            /// <summary>
            /// Value: 0x81000080
            /// </summary>
            Failure_CriticalSWIsModifiedWithoutPermit_1_come = 2164260992U,
            
            /// <summary>
            /// Value: 0x20000080
            /// </summary>
            NotCategorized_CriticalSWIsModifiedWithoutPermit_1_go = 536871040U,
            
            /// <summary>
            /// Value: 0xA0000080
            /// </summary>
            NotCategorized_CriticalSWIsModifiedWithoutPermit_1_come = 2684354688U,
            
            /// <summary>
            /// Value: 0x8000092
            /// </summary>
            Out_of_specification_DensityMonitoring_1_go = 134217874U,
            
            /// <summary>
            /// Value: 0x88000092
            /// </summary>
            Out_of_specification_DensityMonitoring_1_come = 2281701522U,
            
            /// <summary>
            /// Value: 0x20000092
            /// </summary>
            NotCategorized_DensityMonitoring_1_go = 536871058U,
            
            /// <summary>
            /// Value: 0xA0000092
            /// </summary>
            NotCategorized_DensityMonitoring_1_come = 2684354706U,
            
            /// <summary>
            /// Value: 0x8800092
            /// </summary>
            Sim_Out_of_specification_DensityMonitoring_1_go = 142606482U,
            
            /// <summary>
            /// Value: 0x88800092
            /// </summary>
            Sim_Out_of_specification_DensityMonitoring_1_come = 2290090130U,
            
            /// <summary>
            /// Value: 0x20800092
            /// </summary>
            Sim_NotCategorized_DensityMonitoring_1_go = 545259666U,
            
            /// <summary>
            /// Value: 0xA0800092
            /// </summary>
            Sim_NotCategorized_DensityMonitoring_1_come = 2692743314U,
            
            /// <summary>
            /// Value: 0x100001CB
            /// </summary>
            Information_VerificationFailModuleIO_1 = 268435915U,
            
            /// <summary>
            /// Value: 0x1000006E
            /// </summary>
            Information_HWWriteProtectionChanged_1 = 268435566U,
            
            /// <summary>
            /// Value: 0x1000125
            /// </summary>
            Failure_Reserved4_1_go = 16777509U,
            
            /// <summary>
            /// Value: 0x81000125
            /// </summary>
            Failure_Reserved4_1_come = 2164261157U,
            
            /// <summary>
            /// Value: 0x20000125
            /// </summary>
            NotCategorized_Reserved4_1_go = 536871205U,
            
            /// <summary>
            /// Value: 0xA0000125
            /// </summary>
            NotCategorized_Reserved4_1_come = 2684354853U,
            
            /// <summary>
            /// Value: 0x1800125
            /// </summary>
            Sim_Failure_Reserved4_1_go = 25166117U,
            
            /// <summary>
            /// Value: 0x81800125
            /// </summary>
            Sim_Failure_Reserved4_1_come = 2172649765U,
            
            /// <summary>
            /// Value: 0x20800125
            /// </summary>
            Sim_NotCategorized_Reserved4_1_go = 545259813U,
            
            /// <summary>
            /// Value: 0xA0800125
            /// </summary>
            Sim_NotCategorized_Reserved4_1_come = 2692743461U,
            
            /// <summary>
            /// Value: 0x200008D
            /// </summary>
            Check_SimulationFrequencyOut_1_go = 33554573U,
            
            /// <summary>
            /// Value: 0x8200008D
            /// </summary>
            Check_SimulationFrequencyOut_1_come = 2181038221U,
            
            /// <summary>
            /// Value: 0x2000008D
            /// </summary>
            NotCategorized_SimulationFrequencyOut_1_go = 536871053U,
            
            /// <summary>
            /// Value: 0xA000008D
            /// </summary>
            NotCategorized_SimulationFrequencyOut_1_come = 2684354701U,
            
            /// <summary>
            /// Value: 0x280008D
            /// </summary>
            Sim_Check_SimulationFrequencyOut_1_go = 41943181U,
            
            /// <summary>
            /// Value: 0x8280008D
            /// </summary>
            Sim_Check_SimulationFrequencyOut_1_come = 2189426829U,
            
            /// <summary>
            /// Value: 0x2080008D
            /// </summary>
            Sim_NotCategorized_SimulationFrequencyOut_1_go = 545259661U,
            
            /// <summary>
            /// Value: 0xA080008D
            /// </summary>
            Sim_NotCategorized_SimulationFrequencyOut_1_come = 2692743309U,
            
            /// <summary>
            /// Value: 0x100001CE
            /// </summary>
            Information_VerificationFailSensorElectronicModule_1 = 268435918U,
            
            /// <summary>
            /// Value: 0x1000098
            /// </summary>
            Failure_MemoryHardwareError_1_go = 16777368U,
            
            /// <summary>
            /// Value: 0x81000098
            /// </summary>
            Failure_MemoryHardwareError_1_come = 2164261016U,
            
            /// <summary>
            /// Value: 0x20000098
            /// </summary>
            NotCategorized_MemoryHardwareError_1_go = 536871064U,
            
            /// <summary>
            /// Value: 0xA0000098
            /// </summary>
            NotCategorized_MemoryHardwareError_1_come = 2684354712U,
            
            /// <summary>
            /// Value: 0x1800098
            /// </summary>
            Sim_Failure_MemoryHardwareError_1_go = 25165976U,
            
            /// <summary>
            /// Value: 0x81800098
            /// </summary>
            Sim_Failure_MemoryHardwareError_1_come = 2172649624U,
            
            /// <summary>
            /// Value: 0x20800098
            /// </summary>
            Sim_NotCategorized_MemoryHardwareError_1_go = 545259672U,
            
            /// <summary>
            /// Value: 0xA0800098
            /// </summary>
            Sim_NotCategorized_MemoryHardwareError_1_come = 2692743320U,
            
            /// <summary>
            /// Value: 0x1000018D
            /// </summary>
            Information_BusUserLevelChanged_1 = 268435853U,
            
            /// <summary>
            /// Value: 0x10000E5
            /// </summary>
            Failure_MemoryHardwareErrorMainboard_1_go = 16777445U,
            
            /// <summary>
            /// Value: 0x810000E5
            /// </summary>
            Failure_MemoryHardwareErrorMainboard_1_come = 2164261093U,
            
            /// <summary>
            /// Value: 0x200000E5
            /// </summary>
            NotCategorized_MemoryHardwareErrorMainboard_1_go = 536871141U,
            
            /// <summary>
            /// Value: 0xA00000E5
            /// </summary>
            NotCategorized_MemoryHardwareErrorMainboard_1_come = 2684354789U,
            
            /// <summary>
            /// Value: 0x2000069
            /// </summary>
            Check_ParaDownloadActive_1_go = 33554537U,
            
            /// <summary>
            /// Value: 0x82000069
            /// </summary>
            Check_ParaDownloadActive_1_come = 2181038185U,
            
            /// <summary>
            /// Value: 0x20000069
            /// </summary>
            NotCategorized_ParaDownloadActive_1_go = 536871017U,
            
            /// <summary>
            /// Value: 0xA0000069
            /// </summary>
            NotCategorized_ParaDownloadActive_1_come = 2684354665U,
            
            /// <summary>
            /// Value: 0x100008A
            /// </summary>
            Failure_RangeFrequencyOut_1_go = 16777354U,
            
            /// <summary>
            /// Value: 0x8100008A
            /// </summary>
            Failure_RangeFrequencyOut_1_come = 2164261002U,
            
            /// <summary>
            /// Value: 0x2000008A
            /// </summary>
            NotCategorized_RangeFrequencyOut_1_go = 536871050U,
            
            /// <summary>
            /// Value: 0xA000008A
            /// </summary>
            NotCategorized_RangeFrequencyOut_1_come = 2684354698U,
            
            /// <summary>
            /// Value: 0x180008A
            /// </summary>
            Sim_Failure_RangeFrequencyOut_1_go = 25165962U,
            
            /// <summary>
            /// Value: 0x8180008A
            /// </summary>
            Sim_Failure_RangeFrequencyOut_1_come = 2172649610U,
            
            /// <summary>
            /// Value: 0x2080008A
            /// </summary>
            Sim_NotCategorized_RangeFrequencyOut_1_go = 545259658U,
            
            /// <summary>
            /// Value: 0xA080008A
            /// </summary>
            Sim_NotCategorized_RangeFrequencyOut_1_come = 2692743306U,
            
            /// <summary>
            /// Value: 0x400008A
            /// </summary>
            Maintenance_RangeFrequencyOut_1_go = 67109002U,
            
            /// <summary>
            /// Value: 0x8400008A
            /// </summary>
            Maintenance_RangeFrequencyOut_1_come = 2214592650U,
            
            /// <summary>
            /// Value: 0x480008A
            /// </summary>
            Sim_Maintenance_RangeFrequencyOut_1_go = 75497610U,
            
            /// <summary>
            /// Value: 0x8480008A
            /// </summary>
            Sim_Maintenance_RangeFrequencyOut_1_come = 2222981258U,
            
            /// <summary>
            /// Value: 0x200008A
            /// </summary>
            Check_RangeFrequencyOut_1_go = 33554570U,
            
            /// <summary>
            /// Value: 0x8200008A
            /// </summary>
            Check_RangeFrequencyOut_1_come = 2181038218U,
            
            /// <summary>
            /// Value: 0x280008A
            /// </summary>
            Sim_Check_RangeFrequencyOut_1_go = 41943178U,
            
            /// <summary>
            /// Value: 0x8280008A
            /// </summary>
            Sim_Check_RangeFrequencyOut_1_come = 2189426826U,
            
            /// <summary>
            /// Value: 0x800008A
            /// </summary>
            Out_of_specification_RangeFrequencyOut_1_go = 134217866U,
            
            /// <summary>
            /// Value: 0x8800008A
            /// </summary>
            Out_of_specification_RangeFrequencyOut_1_come = 2281701514U,
            
            /// <summary>
            /// Value: 0x880008A
            /// </summary>
            Sim_Out_of_specification_RangeFrequencyOut_1_go = 142606474U,
            
            /// <summary>
            /// Value: 0x8880008A
            /// </summary>
            Sim_Out_of_specification_RangeFrequencyOut_1_come = 2290090122U,
            
            /// <summary>
            /// Value: 0x100000BB
            /// </summary>
            Information_DisplayBackupClonePerformed_1 = 268435643U,
            
            /// <summary>
            /// Value: 0x10000B6
            /// </summary>
            Failure_BufferCurrentOut_1_go = 16777398U,
            
            /// <summary>
            /// Value: 0x810000B6
            /// </summary>
            Failure_BufferCurrentOut_1_come = 2164261046U,
            
            /// <summary>
            /// Value: 0x200000B6
            /// </summary>
            NotCategorized_BufferCurrentOut_1_go = 536871094U,
            
            /// <summary>
            /// Value: 0xA00000B6
            /// </summary>
            NotCategorized_BufferCurrentOut_1_come = 2684354742U,
            
            /// <summary>
            /// Value: 0x40000B6
            /// </summary>
            Maintenance_BufferCurrentOut_1_go = 67109046U,
            
            /// <summary>
            /// Value: 0x840000B6
            /// </summary>
            Maintenance_BufferCurrentOut_1_come = 2214592694U,
            
            /// <summary>
            /// Value: 0x20000B6
            /// </summary>
            Check_BufferCurrentOut_1_go = 33554614U,
            
            /// <summary>
            /// Value: 0x820000B6
            /// </summary>
            Check_BufferCurrentOut_1_come = 2181038262U,
            
            /// <summary>
            /// Value: 0x80000B6
            /// </summary>
            Out_of_specification_BufferCurrentOut_1_go = 134217910U,
            
            /// <summary>
            /// Value: 0x880000B6
            /// </summary>
            Out_of_specification_BufferCurrentOut_1_come = 2281701558U,
            
            /// <summary>
            /// Value: 0x200008E
            /// </summary>
            Check_SimulationPulseOut_1_go = 33554574U,
            
            /// <summary>
            /// Value: 0x8200008E
            /// </summary>
            Check_SimulationPulseOut_1_come = 2181038222U,
            
            /// <summary>
            /// Value: 0x2000008E
            /// </summary>
            NotCategorized_SimulationPulseOut_1_go = 536871054U,
            
            /// <summary>
            /// Value: 0xA000008E
            /// </summary>
            NotCategorized_SimulationPulseOut_1_come = 2684354702U,
            
            /// <summary>
            /// Value: 0x280008E
            /// </summary>
            Sim_Check_SimulationPulseOut_1_go = 41943182U,
            
            /// <summary>
            /// Value: 0x8280008E
            /// </summary>
            Sim_Check_SimulationPulseOut_1_come = 2189426830U,
            
            /// <summary>
            /// Value: 0x2080008E
            /// </summary>
            Sim_NotCategorized_SimulationPulseOut_1_go = 545259662U,
            
            /// <summary>
            /// Value: 0xA080008E
            /// </summary>
            Sim_NotCategorized_SimulationPulseOut_1_come = 2692743310U,
            
            /// <summary>
            /// Value: 0x10000D6
            /// </summary>
            Failure_MeasTempCircShort_1_go = 16777430U,
            
            /// <summary>
            /// Value: 0x810000D6
            /// </summary>
            Failure_MeasTempCircShort_1_come = 2164261078U,
            
            /// <summary>
            /// Value: 0x200000D6
            /// </summary>
            NotCategorized_MeasTempCircShort_1_go = 536871126U,
            
            /// <summary>
            /// Value: 0xA00000D6
            /// </summary>
            NotCategorized_MeasTempCircShort_1_come = 2684354774U,
            
            /// <summary>
            /// Value: 0x100014A
            /// </summary>
            Failure_IPAddressConflict_1_go = 16777546U,
            
            /// <summary>
            /// Value: 0x8100014A
            /// </summary>
            Failure_IPAddressConflict_1_come = 2164261194U,
            
            /// <summary>
            /// Value: 0x2000014A
            /// </summary>
            NotCategorized_IPAddressConflict_1_go = 536871242U,
            
            /// <summary>
            /// Value: 0xA000014A
            /// </summary>
            NotCategorized_IPAddressConflict_1_come = 2684354890U,
            
            /// <summary>
            /// Value: 0x180014A
            /// </summary>
            Sim_Failure_IPAddressConflict_1_go = 25166154U,
            
            /// <summary>
            /// Value: 0x8180014A
            /// </summary>
            Sim_Failure_IPAddressConflict_1_come = 2172649802U,
            
            /// <summary>
            /// Value: 0x2080014A
            /// </summary>
            Sim_NotCategorized_IPAddressConflict_1_go = 545259850U,
            
            /// <summary>
            /// Value: 0xA080014A
            /// </summary>
            Sim_NotCategorized_IPAddressConflict_1_come = 2692743498U,
            
            /// <summary>
            /// Value: 0x100016E
            /// </summary>
            Failure_TDAT_ContentIncompatibeOrCorrupt_1_go = 16777582U,
            
            /// <summary>
            /// Value: 0x8100016E
            /// </summary>
            Failure_TDAT_ContentIncompatibeOrCorrupt_1_come = 2164261230U,
            
            /// <summary>
            /// Value: 0x2000016E
            /// </summary>
            NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_go = 536871278U,
            
            /// <summary>
            /// Value: 0xA000016E
            /// </summary>
            NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_come = 2684354926U,
            
            /// <summary>
            /// Value: 0x180016E
            /// </summary>
            Sim_Failure_TDAT_ContentIncompatibeOrCorrupt_1_go = 25166190U,
            
            /// <summary>
            /// Value: 0x8180016E
            /// </summary>
            Sim_Failure_TDAT_ContentIncompatibeOrCorrupt_1_come = 2172649838U,
            
            /// <summary>
            /// Value: 0x2080016E
            /// </summary>
            Sim_NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_go = 545259886U,
            
            /// <summary>
            /// Value: 0xA080016E
            /// </summary>
            Sim_NotCategorized_TDAT_ContentIncompatibeOrCorrupt_1_come = 2692743534U,
            
            /// <summary>
            /// Value: 0x2000090
            /// </summary>
            Check_SimulationFailsafe_1_go = 33554576U,
            
            /// <summary>
            /// Value: 0x82000090
            /// </summary>
            Check_SimulationFailsafe_1_come = 2181038224U,
            
            /// <summary>
            /// Value: 0x20000090
            /// </summary>
            NotCategorized_SimulationFailsafe_1_go = 536871056U,
            
            /// <summary>
            /// Value: 0xA0000090
            /// </summary>
            NotCategorized_SimulationFailsafe_1_come = 2684354704U,
            
            /// <summary>
            /// Value: 0x2800090
            /// </summary>
            Sim_Check_SimulationFailsafe_1_go = 41943184U,
            
            /// <summary>
            /// Value: 0x82800090
            /// </summary>
            Sim_Check_SimulationFailsafe_1_come = 2189426832U,
            
            /// <summary>
            /// Value: 0x20800090
            /// </summary>
            Sim_NotCategorized_SimulationFailsafe_1_go = 545259664U,
            
            /// <summary>
            /// Value: 0xA0800090
            /// </summary>
            Sim_NotCategorized_SimulationFailsafe_1_come = 2692743312U,
            
            /// <summary>
            /// Value: 0x100008C
            /// </summary>
            Failure_RangePulseOut_1_go = 16777356U,
            
            /// <summary>
            /// Value: 0x8100008C
            /// </summary>
            Failure_RangePulseOut_1_come = 2164261004U,
            
            /// <summary>
            /// Value: 0x2000008C
            /// </summary>
            NotCategorized_RangePulseOut_1_go = 536871052U,
            
            /// <summary>
            /// Value: 0xA000008C
            /// </summary>
            NotCategorized_RangePulseOut_1_come = 2684354700U,
            
            /// <summary>
            /// Value: 0x180008C
            /// </summary>
            Sim_Failure_RangePulseOut_1_go = 25165964U,
            
            /// <summary>
            /// Value: 0x8180008C
            /// </summary>
            Sim_Failure_RangePulseOut_1_come = 2172649612U,
            
            /// <summary>
            /// Value: 0x2080008C
            /// </summary>
            Sim_NotCategorized_RangePulseOut_1_go = 545259660U,
            
            /// <summary>
            /// Value: 0xA080008C
            /// </summary>
            Sim_NotCategorized_RangePulseOut_1_come = 2692743308U,
            
            /// <summary>
            /// Value: 0x400008C
            /// </summary>
            Maintenance_RangePulseOut_1_go = 67109004U,
            
            /// <summary>
            /// Value: 0x8400008C
            /// </summary>
            Maintenance_RangePulseOut_1_come = 2214592652U,
            
            /// <summary>
            /// Value: 0x480008C
            /// </summary>
            Sim_Maintenance_RangePulseOut_1_go = 75497612U,
            
            /// <summary>
            /// Value: 0x8480008C
            /// </summary>
            Sim_Maintenance_RangePulseOut_1_come = 2222981260U,
            
            /// <summary>
            /// Value: 0x200008C
            /// </summary>
            Check_RangePulseOut_1_go = 33554572U,
            
            /// <summary>
            /// Value: 0x8200008C
            /// </summary>
            Check_RangePulseOut_1_come = 2181038220U,
            
            /// <summary>
            /// Value: 0x280008C
            /// </summary>
            Sim_Check_RangePulseOut_1_go = 41943180U,
            
            /// <summary>
            /// Value: 0x8280008C
            /// </summary>
            Sim_Check_RangePulseOut_1_come = 2189426828U,
            
            /// <summary>
            /// Value: 0x800008C
            /// </summary>
            Out_of_specification_RangePulseOut_1_go = 134217868U,
            
            /// <summary>
            /// Value: 0x8800008C
            /// </summary>
            Out_of_specification_RangePulseOut_1_come = 2281701516U,
            
            /// <summary>
            /// Value: 0x880008C
            /// </summary>
            Sim_Out_of_specification_RangePulseOut_1_go = 142606476U,
            
            /// <summary>
            /// Value: 0x8880008C
            /// </summary>
            Sim_Out_of_specification_RangePulseOut_1_come = 2290090124U,
            
            /// <summary>
            /// Value: 0x10000E7
            /// </summary>
            Failure_MemoryHardwareErrorSensor_1_go = 16777447U,
            
            /// <summary>
            /// Value: 0x810000E7
            /// </summary>
            Failure_MemoryHardwareErrorSensor_1_come = 2164261095U,
            
            /// <summary>
            /// Value: 0x200000E7
            /// </summary>
            NotCategorized_MemoryHardwareErrorSensor_1_go = 536871143U,
            
            /// <summary>
            /// Value: 0xA00000E7
            /// </summary>
            NotCategorized_MemoryHardwareErrorSensor_1_come = 2684354791U,
            
            /// <summary>
            /// Value: 0x18000E7
            /// </summary>
            Sim_Failure_MemoryHardwareErrorSensor_1_go = 25166055U,
            
            /// <summary>
            /// Value: 0x818000E7
            /// </summary>
            Sim_Failure_MemoryHardwareErrorSensor_1_come = 2172649703U,
            
            /// <summary>
            /// Value: 0x208000E7
            /// </summary>
            Sim_NotCategorized_MemoryHardwareErrorSensor_1_go = 545259751U,
            
            /// <summary>
            /// Value: 0xA08000E7
            /// </summary>
            Sim_NotCategorized_MemoryHardwareErrorSensor_1_come = 2692743399U,
            
            /// <summary>
            /// Value: 0x100009F
            /// </summary>
            Failure_MemoryContentErrorMainboard_1_go = 16777375U,
            
            /// <summary>
            /// Value: 0x8100009F
            /// </summary>
            Failure_MemoryContentErrorMainboard_1_come = 2164261023U,
            
            /// <summary>
            /// Value: 0x2000009F
            /// </summary>
            NotCategorized_MemoryContentErrorMainboard_1_go = 536871071U,
            
            /// <summary>
            /// Value: 0xA000009F
            /// </summary>
            NotCategorized_MemoryContentErrorMainboard_1_come = 2684354719U,
            
            /// <summary>
            /// Value: 0x100000BC
            /// </summary>
            Information_DisplayBackupDeletePerformed_1 = 268435644U,
            
            /// <summary>
            /// Value: 0x1000124
            /// </summary>
            Failure_Reserved3_1_go = 16777508U,
            
            /// <summary>
            /// Value: 0x81000124
            /// </summary>
            Failure_Reserved3_1_come = 2164261156U,
            
            /// <summary>
            /// Value: 0x20000124
            /// </summary>
            NotCategorized_Reserved3_1_go = 536871204U,
            
            /// <summary>
            /// Value: 0xA0000124
            /// </summary>
            NotCategorized_Reserved3_1_come = 2684354852U,
            
            /// <summary>
            /// Value: 0x1800124
            /// </summary>
            Sim_Failure_Reserved3_1_go = 25166116U,
            
            /// <summary>
            /// Value: 0x81800124
            /// </summary>
            Sim_Failure_Reserved3_1_come = 2172649764U,
            
            /// <summary>
            /// Value: 0x20800124
            /// </summary>
            Sim_NotCategorized_Reserved3_1_go = 545259812U,
            
            /// <summary>
            /// Value: 0xA0800124
            /// </summary>
            Sim_NotCategorized_Reserved3_1_come = 2692743460U,
            
            /// <summary>
            /// Value: 0x10000161
            /// </summary>
            Information_EPDAdjOK_1 = 268435809U,
            
            /// <summary>
            /// Value: 0x100015B
            /// </summary>
            Failure_Electrode1Potential_1_go = 16777563U,
            
            /// <summary>
            /// Value: 0x8100015B
            /// </summary>
            Failure_Electrode1Potential_1_come = 2164261211U,
            
            /// <summary>
            /// Value: 0x2000015B
            /// </summary>
            NotCategorized_Electrode1Potential_1_go = 536871259U,
            
            /// <summary>
            /// Value: 0xA000015B
            /// </summary>
            NotCategorized_Electrode1Potential_1_come = 2684354907U,
            
            /// <summary>
            /// Value: 0x180015B
            /// </summary>
            Sim_Failure_Electrode1Potential_1_go = 25166171U,
            
            /// <summary>
            /// Value: 0x8180015B
            /// </summary>
            Sim_Failure_Electrode1Potential_1_come = 2172649819U,
            
            /// <summary>
            /// Value: 0x2080015B
            /// </summary>
            Sim_NotCategorized_Electrode1Potential_1_go = 545259867U,
            
            /// <summary>
            /// Value: 0xA080015B
            /// </summary>
            Sim_NotCategorized_Electrode1Potential_1_come = 2692743515U,
            
            /// <summary>
            /// Value: 0x10000D5
            /// </summary>
            Failure_MeasTempCircOpen_1_go = 16777429U,
            
            /// <summary>
            /// Value: 0x810000D5
            /// </summary>
            Failure_MeasTempCircOpen_1_come = 2164261077U,
            
            /// <summary>
            /// Value: 0x200000D5
            /// </summary>
            NotCategorized_MeasTempCircOpen_1_go = 536871125U,
            
            /// <summary>
            /// Value: 0xA00000D5
            /// </summary>
            NotCategorized_MeasTempCircOpen_1_come = 2684354773U,
            
            /// <summary>
            /// Value: 0x18000D5
            /// </summary>
            Sim_Failure_MeasTempCircOpen_1_go = 25166037U,
            
            /// <summary>
            /// Value: 0x818000D5
            /// </summary>
            Sim_Failure_MeasTempCircOpen_1_come = 2172649685U,
            
            /// <summary>
            /// Value: 0x208000D5
            /// </summary>
            Sim_NotCategorized_MeasTempCircOpen_1_go = 545259733U,
            
            /// <summary>
            /// Value: 0xA08000D5
            /// </summary>
            Sim_NotCategorized_MeasTempCircOpen_1_come = 2692743381U,
            
            /// <summary>
            /// Value: 0x8000153
            /// </summary>
            Out_of_specification_CoilBalance_1_go = 134218067U,
            
            /// <summary>
            /// Value: 0x88000153
            /// </summary>
            Out_of_specification_CoilBalance_1_come = 2281701715U,
            
            /// <summary>
            /// Value: 0x20000153
            /// </summary>
            NotCategorized_CoilBalance_1_go = 536871251U,
            
            /// <summary>
            /// Value: 0xA0000153
            /// </summary>
            NotCategorized_CoilBalance_1_come = 2684354899U,
            
            /// <summary>
            /// Value: 0x8800153
            /// </summary>
            Sim_Out_of_specification_CoilBalance_1_go = 142606675U,
            
            /// <summary>
            /// Value: 0x88800153
            /// </summary>
            Sim_Out_of_specification_CoilBalance_1_come = 2290090323U,
            
            /// <summary>
            /// Value: 0x20800153
            /// </summary>
            Sim_NotCategorized_CoilBalance_1_go = 545259859U,
            
            /// <summary>
            /// Value: 0xA0800153
            /// </summary>
            Sim_NotCategorized_CoilBalance_1_come = 2692743507U,
            
            /// <summary>
            /// Value: 0x10000C5
            /// </summary>
            Failure_FluidTempTooHigh_1_go = 16777413U,
            
            /// <summary>
            /// Value: 0x810000C5
            /// </summary>
            Failure_FluidTempTooHigh_1_come = 2164261061U,
            
            /// <summary>
            /// Value: 0x200000C5
            /// </summary>
            NotCategorized_FluidTempTooHigh_1_go = 536871109U,
            
            /// <summary>
            /// Value: 0xA00000C5
            /// </summary>
            NotCategorized_FluidTempTooHigh_1_come = 2684354757U,
            
            /// <summary>
            /// Value: 0x18000C5
            /// </summary>
            Sim_Failure_FluidTempTooHigh_1_go = 25166021U,
            
            /// <summary>
            /// Value: 0x818000C5
            /// </summary>
            Sim_Failure_FluidTempTooHigh_1_come = 2172649669U,
            
            /// <summary>
            /// Value: 0x208000C5
            /// </summary>
            Sim_NotCategorized_FluidTempTooHigh_1_go = 545259717U,
            
            /// <summary>
            /// Value: 0xA08000C5
            /// </summary>
            Sim_NotCategorized_FluidTempTooHigh_1_come = 2692743365U,
            
            /// <summary>
            /// Value: 0x40000C5
            /// </summary>
            Maintenance_FluidTempTooHigh_1_go = 67109061U,
            
            /// <summary>
            /// Value: 0x840000C5
            /// </summary>
            Maintenance_FluidTempTooHigh_1_come = 2214592709U,
            
            /// <summary>
            /// Value: 0x48000C5
            /// </summary>
            Sim_Maintenance_FluidTempTooHigh_1_go = 75497669U,
            
            /// <summary>
            /// Value: 0x848000C5
            /// </summary>
            Sim_Maintenance_FluidTempTooHigh_1_come = 2222981317U,
            
            /// <summary>
            /// Value: 0x20000C5
            /// </summary>
            Check_FluidTempTooHigh_1_go = 33554629U,
            
            /// <summary>
            /// Value: 0x820000C5
            /// </summary>
            Check_FluidTempTooHigh_1_come = 2181038277U,
            
            /// <summary>
            /// Value: 0x28000C5
            /// </summary>
            Sim_Check_FluidTempTooHigh_1_go = 41943237U,
            
            /// <summary>
            /// Value: 0x828000C5
            /// </summary>
            Sim_Check_FluidTempTooHigh_1_come = 2189426885U,
            
            /// <summary>
            /// Value: 0x80000C5
            /// </summary>
            Out_of_specification_FluidTempTooHigh_1_go = 134217925U,
            
            /// <summary>
            /// Value: 0x880000C5
            /// </summary>
            Out_of_specification_FluidTempTooHigh_1_come = 2281701573U,
            
            /// <summary>
            /// Value: 0x88000C5
            /// </summary>
            Sim_Out_of_specification_FluidTempTooHigh_1_go = 142606533U,
            
            /// <summary>
            /// Value: 0x888000C5
            /// </summary>
            Sim_Out_of_specification_FluidTempTooHigh_1_come = 2290090181U,
            
            /// <summary>
            /// Value: 0x100001C9
            /// </summary>
            Information_VerificationFailMeasuringError_1 = 268435913U,
            
            /// <summary>
            /// Value: 0x10000108
            /// </summary>
            Information_SafteySequenceAborted_1 = 268435720U,
            
            /// <summary>
            /// Value: 0x2000004
            /// </summary>
            Check_Trim_1_go = 33554436U,
            
            /// <summary>
            /// Value: 0x82000004
            /// </summary>
            Check_Trim_1_come = 2181038084U,
            
            /// <summary>
            /// Value: 0x20000004
            /// </summary>
            NotCategorized_Trim_1_go = 536870916U,
            
            /// <summary>
            /// Value: 0xA0000004
            /// </summary>
            NotCategorized_Trim_1_come = 2684354564U,
            
            /// <summary>
            /// Value: 0x2800004
            /// </summary>
            Sim_Check_Trim_1_go = 41943044U,
            
            /// <summary>
            /// Value: 0x82800004
            /// </summary>
            Sim_Check_Trim_1_come = 2189426692U,
            
            /// <summary>
            /// Value: 0x20800004
            /// </summary>
            Sim_NotCategorized_Trim_1_go = 545259524U,
            
            /// <summary>
            /// Value: 0xA0800004
            /// </summary>
            Sim_NotCategorized_Trim_1_come = 2692743172U,
            
            /// <summary>
            /// Value: 0x100007D
            /// </summary>
            Failure_RAMDefectOnMB_1_go = 16777341U,
            
            /// <summary>
            /// Value: 0x8100007D
            /// </summary>
            Failure_RAMDefectOnMB_1_come = 2164260989U,
            
            /// <summary>
            /// Value: 0x2000007D
            /// </summary>
            NotCategorized_RAMDefectOnMB_1_go = 536871037U,
            
            /// <summary>
            /// Value: 0xA000007D
            /// </summary>
            NotCategorized_RAMDefectOnMB_1_come = 2684354685U,
            
            /// <summary>
            /// Value: 0x180007D
            /// </summary>
            Sim_Failure_RAMDefectOnMB_1_go = 25165949U,
            
            /// <summary>
            /// Value: 0x8180007D
            /// </summary>
            Sim_Failure_RAMDefectOnMB_1_come = 2172649597U,
            
            /// <summary>
            /// Value: 0x2080007D
            /// </summary>
            Sim_NotCategorized_RAMDefectOnMB_1_go = 545259645U,
            
            /// <summary>
            /// Value: 0xA080007D
            /// </summary>
            Sim_NotCategorized_RAMDefectOnMB_1_come = 2692743293U,
            
            /// <summary>
            /// Value: 0x10000089
            /// </summary>
            Information_ElectronicChange_1 = 268435593U,
            
            /// <summary>
            /// Value: 0x2000094
            /// </summary>
            Check_PositiveZeroReturn_1_go = 33554580U,
            
            /// <summary>
            /// Value: 0x82000094
            /// </summary>
            Check_PositiveZeroReturn_1_come = 2181038228U,
            
            /// <summary>
            /// Value: 0x20000094
            /// </summary>
            NotCategorized_PositiveZeroReturn_1_go = 536871060U,
            
            /// <summary>
            /// Value: 0xA0000094
            /// </summary>
            NotCategorized_PositiveZeroReturn_1_come = 2684354708U,
            
            /// <summary>
            /// Value: 0x2800094
            /// </summary>
            Sim_Check_PositiveZeroReturn_1_go = 41943188U,
            
            /// <summary>
            /// Value: 0x82800094
            /// </summary>
            Sim_Check_PositiveZeroReturn_1_come = 2189426836U,
            
            /// <summary>
            /// Value: 0x20800094
            /// </summary>
            Sim_NotCategorized_PositiveZeroReturn_1_go = 545259668U,
            
            /// <summary>
            /// Value: 0xA0800094
            /// </summary>
            Sim_NotCategorized_PositiveZeroReturn_1_come = 2692743316U,
            
            /// <summary>
            /// Value: 0x100000B9
            /// </summary>
            Information_DisplayBackupStorePerformed_1 = 268435641U,
            
            /// <summary>
            /// Value: 0x1000009B
            /// </summary>
            Information_ResetTemperaturePointer_1 = 268435611U,
            
            /// <summary>
            /// Value: 0x800016B
            /// </summary>
            Out_of_specification_EPDNotAdjusted_1_go = 134218091U,
            
            /// <summary>
            /// Value: 0x8800016B
            /// </summary>
            Out_of_specification_EPDNotAdjusted_1_come = 2281701739U,
            
            /// <summary>
            /// Value: 0x2000016B
            /// </summary>
            NotCategorized_EPDNotAdjusted_1_go = 536871275U,
            
            /// <summary>
            /// Value: 0xA000016B
            /// </summary>
            NotCategorized_EPDNotAdjusted_1_come = 2684354923U,
            
            /// <summary>
            /// Value: 0x880016B
            /// </summary>
            Sim_Out_of_specification_EPDNotAdjusted_1_go = 142606699U,
            
            /// <summary>
            /// Value: 0x8880016B
            /// </summary>
            Sim_Out_of_specification_EPDNotAdjusted_1_come = 2290090347U,
            
            /// <summary>
            /// Value: 0x2080016B
            /// </summary>
            Sim_NotCategorized_EPDNotAdjusted_1_go = 545259883U,
            
            /// <summary>
            /// Value: 0xA080016B
            /// </summary>
            Sim_NotCategorized_EPDNotAdjusted_1_come = 2692743531U,
            
            /// <summary>
            /// Value: 0x400006A
            /// </summary>
            Maintenance_LastParaDownloadWithWarnings_1_go = 67108970U,
            
            /// <summary>
            /// Value: 0x8400006A
            /// </summary>
            Maintenance_LastParaDownloadWithWarnings_1_come = 2214592618U,
            
            /// <summary>
            /// Value: 0x2000006A
            /// </summary>
            NotCategorized_LastParaDownloadWithWarnings_1_go = 536871018U,
            
            /// <summary>
            /// Value: 0xA000006A
            /// </summary>
            NotCategorized_LastParaDownloadWithWarnings_1_come = 2684354666U,
            
            /// <summary>
            /// Value: 0x480006A
            /// </summary>
            Sim_Maintenance_LastParaDownloadWithWarnings_1_go = 75497578U,
            
            /// <summary>
            /// Value: 0x8480006A
            /// </summary>
            Sim_Maintenance_LastParaDownloadWithWarnings_1_come = 2222981226U,
            
            /// <summary>
            /// Value: 0x2080006A
            /// </summary>
            Sim_NotCategorized_LastParaDownloadWithWarnings_1_go = 545259626U,
            
            /// <summary>
            /// Value: 0xA080006A
            /// </summary>
            Sim_NotCategorized_LastParaDownloadWithWarnings_1_come = 2692743274U,
            
            /// <summary>
            /// Value: 0x1000079
            /// </summary>
            Failure_InternalCriticalError_1_go = 16777337U,
            
            /// <summary>
            /// Value: 0x81000079
            /// </summary>
            Failure_InternalCriticalError_1_come = 2164260985U,
            
            /// <summary>
            /// Value: 0x20000079
            /// </summary>
            NotCategorized_InternalCriticalError_1_go = 536871033U,
            
            /// <summary>
            /// Value: 0xA0000079
            /// </summary>
            NotCategorized_InternalCriticalError_1_come = 2684354681U,
            
            /// <summary>
            /// Value: 0x1800079
            /// </summary>
            Sim_Failure_InternalCriticalError_1_go = 25165945U,
            
            /// <summary>
            /// Value: 0x81800079
            /// </summary>
            Sim_Failure_InternalCriticalError_1_come = 2172649593U,
            
            /// <summary>
            /// Value: 0x20800079
            /// </summary>
            Sim_NotCategorized_InternalCriticalError_1_go = 545259641U,
            
            /// <summary>
            /// Value: 0xA0800079
            /// </summary>
            Sim_NotCategorized_InternalCriticalError_1_come = 2692743289U,
            
            /// <summary>
            /// Value: 0x800011D
            /// </summary>
            Out_of_specification_CoilResistance_1_go = 134218013U,
            
            /// <summary>
            /// Value: 0x8800011D
            /// </summary>
            Out_of_specification_CoilResistance_1_come = 2281701661U,
            
            /// <summary>
            /// Value: 0x2000011D
            /// </summary>
            NotCategorized_CoilResistance_1_go = 536871197U,
            
            /// <summary>
            /// Value: 0xA000011D
            /// </summary>
            NotCategorized_CoilResistance_1_come = 2684354845U,
            
            /// <summary>
            /// Value: 0x880011D
            /// </summary>
            Sim_Out_of_specification_CoilResistance_1_go = 142606621U,
            
            /// <summary>
            /// Value: 0x8880011D
            /// </summary>
            Sim_Out_of_specification_CoilResistance_1_come = 2290090269U,
            
            /// <summary>
            /// Value: 0x2080011D
            /// </summary>
            Sim_NotCategorized_CoilResistance_1_go = 545259805U,
            
            /// <summary>
            /// Value: 0xA080011D
            /// </summary>
            Sim_NotCategorized_CoilResistance_1_come = 2692743453U,
            
            /// <summary>
            /// Value: 0x0
            /// </summary>
            Information_DeviceOK_1 = 0U,
            
            /// <summary>
            /// Value: 0x1000122
            /// </summary>
            Failure_FreqOutPulsatingBuffer_1_go = 16777506U,
            
            /// <summary>
            /// Value: 0x81000122
            /// </summary>
            Failure_FreqOutPulsatingBuffer_1_come = 2164261154U,
            
            /// <summary>
            /// Value: 0x20000122
            /// </summary>
            NotCategorized_FreqOutPulsatingBuffer_1_go = 536871202U,
            
            /// <summary>
            /// Value: 0xA0000122
            /// </summary>
            NotCategorized_FreqOutPulsatingBuffer_1_come = 2684354850U,
            
            /// <summary>
            /// Value: 0x4000122
            /// </summary>
            Maintenance_FreqOutPulsatingBuffer_1_go = 67109154U,
            
            /// <summary>
            /// Value: 0x84000122
            /// </summary>
            Maintenance_FreqOutPulsatingBuffer_1_come = 2214592802U,
            
            /// <summary>
            /// Value: 0x2000122
            /// </summary>
            Check_FreqOutPulsatingBuffer_1_go = 33554722U,
            
            /// <summary>
            /// Value: 0x82000122
            /// </summary>
            Check_FreqOutPulsatingBuffer_1_come = 2181038370U,
            
            /// <summary>
            /// Value: 0x8000122
            /// </summary>
            Out_of_specification_FreqOutPulsatingBuffer_1_go = 134218018U,
            
            /// <summary>
            /// Value: 0x88000122
            /// </summary>
            Out_of_specification_FreqOutPulsatingBuffer_1_come = 2281701666U,
            
            /// <summary>
            /// Value: 0x100016F
            /// </summary>
            Failure_MemoryContentErrorDAT_1_go = 16777583U,
            
            /// <summary>
            /// Value: 0x8100016F
            /// </summary>
            Failure_MemoryContentErrorDAT_1_come = 2164261231U,
            
            /// <summary>
            /// Value: 0x2000016F
            /// </summary>
            NotCategorized_MemoryContentErrorDAT_1_go = 536871279U,
            
            /// <summary>
            /// Value: 0xA000016F
            /// </summary>
            NotCategorized_MemoryContentErrorDAT_1_come = 2684354927U,
            
            /// <summary>
            /// Value: 0x180016F
            /// </summary>
            Sim_Failure_MemoryContentErrorDAT_1_go = 25166191U,
            
            /// <summary>
            /// Value: 0x8180016F
            /// </summary>
            Sim_Failure_MemoryContentErrorDAT_1_come = 2172649839U,
            
            /// <summary>
            /// Value: 0x2080016F
            /// </summary>
            Sim_NotCategorized_MemoryContentErrorDAT_1_go = 545259887U,
            
            /// <summary>
            /// Value: 0xA080016F
            /// </summary>
            Sim_NotCategorized_MemoryContentErrorDAT_1_come = 2692743535U,
            
            /// <summary>
            /// Value: 0x8000091
            /// </summary>
            Out_of_specification_FlowMonitoring_1_go = 134217873U,
            
            /// <summary>
            /// Value: 0x88000091
            /// </summary>
            Out_of_specification_FlowMonitoring_1_come = 2281701521U,
            
            /// <summary>
            /// Value: 0x20000091
            /// </summary>
            NotCategorized_FlowMonitoring_1_go = 536871057U,
            
            /// <summary>
            /// Value: 0xA0000091
            /// </summary>
            NotCategorized_FlowMonitoring_1_come = 2684354705U,
            
            /// <summary>
            /// Value: 0x8800091
            /// </summary>
            Sim_Out_of_specification_FlowMonitoring_1_go = 142606481U,
            
            /// <summary>
            /// Value: 0x88800091
            /// </summary>
            Sim_Out_of_specification_FlowMonitoring_1_come = 2290090129U,
            
            /// <summary>
            /// Value: 0x20800091
            /// </summary>
            Sim_NotCategorized_FlowMonitoring_1_go = 545259665U,
            
            /// <summary>
            /// Value: 0xA0800091
            /// </summary>
            Sim_NotCategorized_FlowMonitoring_1_come = 2692743313U,
            
            /// <summary>
            /// Value: 0x10000C1
            /// </summary>
            Failure_ElecTempTooLow_1_go = 16777409U,
            
            /// <summary>
            /// Value: 0x810000C1
            /// </summary>
            Failure_ElecTempTooLow_1_come = 2164261057U,
            
            /// <summary>
            /// Value: 0x200000C1
            /// </summary>
            NotCategorized_ElecTempTooLow_1_go = 536871105U,
            
            /// <summary>
            /// Value: 0xA00000C1
            /// </summary>
            NotCategorized_ElecTempTooLow_1_come = 2684354753U,
            
            /// <summary>
            /// Value: 0x18000C1
            /// </summary>
            Sim_Failure_ElecTempTooLow_1_go = 25166017U,
            
            /// <summary>
            /// Value: 0x818000C1
            /// </summary>
            Sim_Failure_ElecTempTooLow_1_come = 2172649665U,
            
            /// <summary>
            /// Value: 0x208000C1
            /// </summary>
            Sim_NotCategorized_ElecTempTooLow_1_go = 545259713U,
            
            /// <summary>
            /// Value: 0xA08000C1
            /// </summary>
            Sim_NotCategorized_ElecTempTooLow_1_come = 2692743361U,
            
            /// <summary>
            /// Value: 0x40000C1
            /// </summary>
            Maintenance_ElecTempTooLow_1_go = 67109057U,
            
            /// <summary>
            /// Value: 0x840000C1
            /// </summary>
            Maintenance_ElecTempTooLow_1_come = 2214592705U,
            
            /// <summary>
            /// Value: 0x48000C1
            /// </summary>
            Sim_Maintenance_ElecTempTooLow_1_go = 75497665U,
            
            /// <summary>
            /// Value: 0x848000C1
            /// </summary>
            Sim_Maintenance_ElecTempTooLow_1_come = 2222981313U,
            
            /// <summary>
            /// Value: 0x20000C1
            /// </summary>
            Check_ElecTempTooLow_1_go = 33554625U,
            
            /// <summary>
            /// Value: 0x820000C1
            /// </summary>
            Check_ElecTempTooLow_1_come = 2181038273U,
            
            /// <summary>
            /// Value: 0x28000C1
            /// </summary>
            Sim_Check_ElecTempTooLow_1_go = 41943233U,
            
            /// <summary>
            /// Value: 0x828000C1
            /// </summary>
            Sim_Check_ElecTempTooLow_1_come = 2189426881U,
            
            /// <summary>
            /// Value: 0x80000C1
            /// </summary>
            Out_of_specification_ElecTempTooLow_1_go = 134217921U,
            
            /// <summary>
            /// Value: 0x880000C1
            /// </summary>
            Out_of_specification_ElecTempTooLow_1_come = 2281701569U,
            
            /// <summary>
            /// Value: 0x88000C1
            /// </summary>
            Sim_Out_of_specification_ElecTempTooLow_1_go = 142606529U,
            
            /// <summary>
            /// Value: 0x888000C1
            /// </summary>
            Sim_Out_of_specification_ElecTempTooLow_1_come = 2290090177U,
            
            /// <summary>
            /// Value: 0x1000154
            /// </summary>
            Failure_CoilSymmetry_1_go = 16777556U,
            
            /// <summary>
            /// Value: 0x81000154
            /// </summary>
            Failure_CoilSymmetry_1_come = 2164261204U,
            
            /// <summary>
            /// Value: 0x20000154
            /// </summary>
            NotCategorized_CoilSymmetry_1_go = 536871252U,
            
            /// <summary>
            /// Value: 0xA0000154
            /// </summary>
            NotCategorized_CoilSymmetry_1_come = 2684354900U,
            
            /// <summary>
            /// Value: 0x1800154
            /// </summary>
            Sim_Failure_CoilSymmetry_1_go = 25166164U,
            
            /// <summary>
            /// Value: 0x81800154
            /// </summary>
            Sim_Failure_CoilSymmetry_1_come = 2172649812U,
            
            /// <summary>
            /// Value: 0x20800154
            /// </summary>
            Sim_NotCategorized_CoilSymmetry_1_go = 545259860U,
            
            /// <summary>
            /// Value: 0xA0800154
            /// </summary>
            Sim_NotCategorized_CoilSymmetry_1_come = 2692743508U,
            
            /// <summary>
            /// Value: 0x4000154
            /// </summary>
            Maintenance_CoilSymmetry_1_go = 67109204U,
            
            /// <summary>
            /// Value: 0x84000154
            /// </summary>
            Maintenance_CoilSymmetry_1_come = 2214592852U,
            
            /// <summary>
            /// Value: 0x4800154
            /// </summary>
            Sim_Maintenance_CoilSymmetry_1_go = 75497812U,
            
            /// <summary>
            /// Value: 0x84800154
            /// </summary>
            Sim_Maintenance_CoilSymmetry_1_come = 2222981460U,
            
            /// <summary>
            /// Value: 0x2000154
            /// </summary>
            Check_CoilSymmetry_1_go = 33554772U,
            
            /// <summary>
            /// Value: 0x82000154
            /// </summary>
            Check_CoilSymmetry_1_come = 2181038420U,
            
            /// <summary>
            /// Value: 0x2800154
            /// </summary>
            Sim_Check_CoilSymmetry_1_go = 41943380U,
            
            /// <summary>
            /// Value: 0x82800154
            /// </summary>
            Sim_Check_CoilSymmetry_1_come = 2189427028U,
            
            /// <summary>
            /// Value: 0x8000154
            /// </summary>
            Out_of_specification_CoilSymmetry_1_go = 134218068U,
            
            /// <summary>
            /// Value: 0x88000154
            /// </summary>
            Out_of_specification_CoilSymmetry_1_come = 2281701716U,
            
            /// <summary>
            /// Value: 0x8800154
            /// </summary>
            Sim_Out_of_specification_CoilSymmetry_1_go = 142606676U,
            
            /// <summary>
            /// Value: 0x88800154
            /// </summary>
            Sim_Out_of_specification_CoilSymmetry_1_come = 2290090324U,
            
            /// <summary>
            /// Value: 0x1000112
            /// </summary>
            Failure_Reserved2_1_go = 16777490U,
            
            /// <summary>
            /// Value: 0x81000112
            /// </summary>
            Failure_Reserved2_1_come = 2164261138U,
            
            /// <summary>
            /// Value: 0x20000112
            /// </summary>
            NotCategorized_Reserved2_1_go = 536871186U,
            
            /// <summary>
            /// Value: 0xA0000112
            /// </summary>
            NotCategorized_Reserved2_1_come = 2684354834U,
            
            /// <summary>
            /// Value: 0x1800112
            /// </summary>
            Sim_Failure_Reserved2_1_go = 25166098U,
            
            /// <summary>
            /// Value: 0x81800112
            /// </summary>
            Sim_Failure_Reserved2_1_come = 2172649746U,
            
            /// <summary>
            /// Value: 0x20800112
            /// </summary>
            Sim_NotCategorized_Reserved2_1_go = 545259794U,
            
            /// <summary>
            /// Value: 0xA0800112
            /// </summary>
            Sim_NotCategorized_Reserved2_1_come = 2692743442U,
            
            /// <summary>
            /// Value: 0x1000095
            /// </summary>
            Failure_IOMFailureCurrent_1_go = 16777365U,
            
            /// <summary>
            /// Value: 0x81000095
            /// </summary>
            Failure_IOMFailureCurrent_1_come = 2164261013U,
            
            /// <summary>
            /// Value: 0x20000095
            /// </summary>
            NotCategorized_IOMFailureCurrent_1_go = 536871061U,
            
            /// <summary>
            /// Value: 0xA0000095
            /// </summary>
            NotCategorized_IOMFailureCurrent_1_come = 2684354709U,
            
            /// <summary>
            /// Value: 0x1800095
            /// </summary>
            Sim_Failure_IOMFailureCurrent_1_go = 25165973U,
            
            /// <summary>
            /// Value: 0x81800095
            /// </summary>
            Sim_Failure_IOMFailureCurrent_1_come = 2172649621U,
            
            /// <summary>
            /// Value: 0x20800095
            /// </summary>
            Sim_NotCategorized_IOMFailureCurrent_1_go = 545259669U,
            
            /// <summary>
            /// Value: 0xA0800095
            /// </summary>
            Sim_NotCategorized_IOMFailureCurrent_1_come = 2692743317U,
            
            /// <summary>
            /// Value: 0x10000A0
            /// </summary>
            Failure_MemoryContentErrorSensor_1_go = 16777376U,
            
            /// <summary>
            /// Value: 0x810000A0
            /// </summary>
            Failure_MemoryContentErrorSensor_1_come = 2164261024U,
            
            /// <summary>
            /// Value: 0x200000A0
            /// </summary>
            NotCategorized_MemoryContentErrorSensor_1_go = 536871072U,
            
            /// <summary>
            /// Value: 0xA00000A0
            /// </summary>
            NotCategorized_MemoryContentErrorSensor_1_come = 2684354720U,
            
            /// <summary>
            /// Value: 0x18000A0
            /// </summary>
            Sim_Failure_MemoryContentErrorSensor_1_go = 25165984U,
            
            /// <summary>
            /// Value: 0x818000A0
            /// </summary>
            Sim_Failure_MemoryContentErrorSensor_1_come = 2172649632U,
            
            /// <summary>
            /// Value: 0x208000A0
            /// </summary>
            Sim_NotCategorized_MemoryContentErrorSensor_1_go = 545259680U,
            
            /// <summary>
            /// Value: 0xA08000A0
            /// </summary>
            Sim_NotCategorized_MemoryContentErrorSensor_1_come = 2692743328U,
            
            /// <summary>
            /// Value: 0x200015A
            /// </summary>
            Check_ElectrodeCleaningCircuitry_1_go = 33554778U,
            
            /// <summary>
            /// Value: 0x8200015A
            /// </summary>
            Check_ElectrodeCleaningCircuitry_1_come = 2181038426U,
            
            /// <summary>
            /// Value: 0x2000015A
            /// </summary>
            NotCategorized_ElectrodeCleaningCircuitry_1_go = 536871258U,
            
            /// <summary>
            /// Value: 0xA000015A
            /// </summary>
            NotCategorized_ElectrodeCleaningCircuitry_1_come = 2684354906U,
            
            /// <summary>
            /// Value: 0x280015A
            /// </summary>
            Sim_Check_ElectrodeCleaningCircuitry_1_go = 41943386U,
            
            /// <summary>
            /// Value: 0x8280015A
            /// </summary>
            Sim_Check_ElectrodeCleaningCircuitry_1_come = 2189427034U,
            
            /// <summary>
            /// Value: 0x2080015A
            /// </summary>
            Sim_NotCategorized_ElectrodeCleaningCircuitry_1_go = 545259866U,
            
            /// <summary>
            /// Value: 0xA080015A
            /// </summary>
            Sim_NotCategorized_ElectrodeCleaningCircuitry_1_come = 2692743514U,
            
            /// <summary>
            /// Value: 0x1000009D
            /// </summary>
            Information_MemoryContentErrorEventList_1 = 268435613U,
            
            /// <summary>
            /// Value: 0x2000093
            /// </summary>
            Check_SimulationFlow_1_go = 33554579U,
            
            /// <summary>
            /// Value: 0x82000093
            /// </summary>
            Check_SimulationFlow_1_come = 2181038227U,
            
            /// <summary>
            /// Value: 0x20000093
            /// </summary>
            NotCategorized_SimulationFlow_1_go = 536871059U,
            
            /// <summary>
            /// Value: 0xA0000093
            /// </summary>
            NotCategorized_SimulationFlow_1_come = 2684354707U,
            
            /// <summary>
            /// Value: 0x2800093
            /// </summary>
            Sim_Check_SimulationFlow_1_go = 41943187U,
            
            /// <summary>
            /// Value: 0x82800093
            /// </summary>
            Sim_Check_SimulationFlow_1_come = 2189426835U,
            
            /// <summary>
            /// Value: 0x20800093
            /// </summary>
            Sim_NotCategorized_SimulationFlow_1_go = 545259667U,
            
            /// <summary>
            /// Value: 0xA0800093
            /// </summary>
            Sim_NotCategorized_SimulationFlow_1_come = 2692743315U,
            
            /// <summary>
            /// Value: 0x10000116
            /// </summary>
            Information_IOLivePingError_1 = 268435734U,
            
            /// <summary>
            /// Value: 0x200008F
            /// </summary>
            Check_SimulationStateOut_1_go = 33554575U,
            
            /// <summary>
            /// Value: 0x8200008F
            /// </summary>
            Check_SimulationStateOut_1_come = 2181038223U,
            
            /// <summary>
            /// Value: 0x2000008F
            /// </summary>
            NotCategorized_SimulationStateOut_1_go = 536871055U,
            
            /// <summary>
            /// Value: 0xA000008F
            /// </summary>
            NotCategorized_SimulationStateOut_1_come = 2684354703U,
            
            /// <summary>
            /// Value: 0x280008F
            /// </summary>
            Sim_Check_SimulationStateOut_1_go = 41943183U,
            
            /// <summary>
            /// Value: 0x8280008F
            /// </summary>
            Sim_Check_SimulationStateOut_1_come = 2189426831U,
            
            /// <summary>
            /// Value: 0x2080008F
            /// </summary>
            Sim_NotCategorized_SimulationStateOut_1_go = 545259663U,
            
            /// <summary>
            /// Value: 0xA080008F
            /// </summary>
            Sim_NotCategorized_SimulationStateOut_1_come = 2692743311U,
            
            /// <summary>
            /// Value: 0x2000068
            /// </summary>
            Check_ParaDownloadVerificationActive_1_go = 33554536U,
            
            /// <summary>
            /// Value: 0x82000068
            /// </summary>
            Check_ParaDownloadVerificationActive_1_come = 2181038184U,
            
            /// <summary>
            /// Value: 0x20000068
            /// </summary>
            NotCategorized_ParaDownloadVerificationActive_1_go = 536871016U,
            
            /// <summary>
            /// Value: 0xA0000068
            /// </summary>
            NotCategorized_ParaDownloadVerificationActive_1_come = 2684354664U,
            
            /// <summary>
            /// Value: 0x2800068
            /// </summary>
            Sim_Check_ParaDownloadVerificationActive_1_go = 41943144U,
            
            /// <summary>
            /// Value: 0x82800068
            /// </summary>
            Sim_Check_ParaDownloadVerificationActive_1_come = 2189426792U,
            
            /// <summary>
            /// Value: 0x20800068
            /// </summary>
            Sim_NotCategorized_ParaDownloadVerificationActive_1_go = 545259624U,
            
            /// <summary>
            /// Value: 0xA0800068
            /// </summary>
            Sim_NotCategorized_ParaDownloadVerificationActive_1_come = 2692743272U,
            
            /// <summary>
            /// Value: 0x100010B
            /// </summary>
            Failure_MemoryHardwareErrorPWD_1_go = 16777483U,
            
            /// <summary>
            /// Value: 0x8100010B
            /// </summary>
            Failure_MemoryHardwareErrorPWD_1_come = 2164261131U,
            
            /// <summary>
            /// Value: 0x2000010B
            /// </summary>
            NotCategorized_MemoryHardwareErrorPWD_1_go = 536871179U,
            
            /// <summary>
            /// Value: 0xA000010B
            /// </summary>
            NotCategorized_MemoryHardwareErrorPWD_1_come = 2684354827U,
            
            /// <summary>
            /// Value: 0x100001BD
            /// </summary>
            Information_VerificationFailed_1 = 268435901U,
            
            /// <summary>
            /// Value: 0x100006B
            /// </summary>
            Failure_IncompatibleHWConfiguration_1_go = 16777323U,
            
            /// <summary>
            /// Value: 0x8100006B
            /// </summary>
            Failure_IncompatibleHWConfiguration_1_come = 2164260971U,
            
            /// <summary>
            /// Value: 0x2000006B
            /// </summary>
            NotCategorized_IncompatibleHWConfiguration_1_go = 536871019U,
            
            /// <summary>
            /// Value: 0xA000006B
            /// </summary>
            NotCategorized_IncompatibleHWConfiguration_1_come = 2684354667U,
            
            /// <summary>
            /// Value: 0x180006B
            /// </summary>
            Sim_Failure_IncompatibleHWConfiguration_1_go = 25165931U,
            
            /// <summary>
            /// Value: 0x8180006B
            /// </summary>
            Sim_Failure_IncompatibleHWConfiguration_1_come = 2172649579U,
            
            /// <summary>
            /// Value: 0x2080006B
            /// </summary>
            Sim_NotCategorized_IncompatibleHWConfiguration_1_go = 545259627U,
            
            /// <summary>
            /// Value: 0xA080006B
            /// </summary>
            Sim_NotCategorized_IncompatibleHWConfiguration_1_come = 2692743275U,
            
            /// <summary>
            /// Value: 0x10000EA
            /// </summary>
            Failure_Reserved1_1_go = 16777450U,
            
            /// <summary>
            /// Value: 0x810000EA
            /// </summary>
            Failure_Reserved1_1_come = 2164261098U,
            
            /// <summary>
            /// Value: 0x200000EA
            /// </summary>
            NotCategorized_Reserved1_1_go = 536871146U,
            
            /// <summary>
            /// Value: 0xA00000EA
            /// </summary>
            NotCategorized_Reserved1_1_come = 2684354794U,
            
            /// <summary>
            /// Value: 0x18000EA
            /// </summary>
            Sim_Failure_Reserved1_1_go = 25166058U,
            
            /// <summary>
            /// Value: 0x818000EA
            /// </summary>
            Sim_Failure_Reserved1_1_come = 2172649706U,
            
            /// <summary>
            /// Value: 0x208000EA
            /// </summary>
            Sim_NotCategorized_Reserved1_1_go = 545259754U,
            
            /// <summary>
            /// Value: 0xA08000EA
            /// </summary>
            Sim_NotCategorized_Reserved1_1_come = 2692743402U,
            
            /// <summary>
            /// Value: 0x1000031
            /// </summary>
            Failure_InputSignal_1_go = 16777265U,
            
            /// <summary>
            /// Value: 0x81000031
            /// </summary>
            Failure_InputSignal_1_come = 2164260913U,
            
            /// <summary>
            /// Value: 0x20000031
            /// </summary>
            NotCategorized_InputSignal_1_go = 536870961U,
            
            /// <summary>
            /// Value: 0xA0000031
            /// </summary>
            NotCategorized_InputSignal_1_come = 2684354609U,
            
            /// <summary>
            /// Value: 0x1800031
            /// </summary>
            Sim_Failure_InputSignal_1_go = 25165873U,
            
            /// <summary>
            /// Value: 0x81800031
            /// </summary>
            Sim_Failure_InputSignal_1_come = 2172649521U,
            
            /// <summary>
            /// Value: 0x20800031
            /// </summary>
            Sim_NotCategorized_InputSignal_1_go = 545259569U,
            
            /// <summary>
            /// Value: 0xA0800031
            /// </summary>
            Sim_NotCategorized_InputSignal_1_come = 2692743217U,
            
            /// <summary>
            /// Value: 0x100011B
            /// </summary>
            Failure_CoilNotStable_1_go = 16777499U,
            
            /// <summary>
            /// Value: 0x8100011B
            /// </summary>
            Failure_CoilNotStable_1_come = 2164261147U,
            
            /// <summary>
            /// Value: 0x2000011B
            /// </summary>
            NotCategorized_CoilNotStable_1_go = 536871195U,
            
            /// <summary>
            /// Value: 0xA000011B
            /// </summary>
            NotCategorized_CoilNotStable_1_come = 2684354843U,
            
            /// <summary>
            /// Value: 0x180011B
            /// </summary>
            Sim_Failure_CoilNotStable_1_go = 25166107U,
            
            /// <summary>
            /// Value: 0x8180011B
            /// </summary>
            Sim_Failure_CoilNotStable_1_come = 2172649755U,
            
            /// <summary>
            /// Value: 0x2080011B
            /// </summary>
            Sim_NotCategorized_CoilNotStable_1_go = 545259803U,
            
            /// <summary>
            /// Value: 0xA080011B
            /// </summary>
            Sim_NotCategorized_CoilNotStable_1_come = 2692743451U,
            
            /// <summary>
            /// Value: 0x8000157
            /// </summary>
            Out_of_specification_ElectrodeAmplifierLinearity_1_go = 134218071U,
            
            /// <summary>
            /// Value: 0x88000157
            /// </summary>
            Out_of_specification_ElectrodeAmplifierLinearity_1_come = 2281701719U,
            
            /// <summary>
            /// Value: 0x20000157
            /// </summary>
            NotCategorized_ElectrodeAmplifierLinearity_1_go = 536871255U,
            
            /// <summary>
            /// Value: 0xA0000157
            /// </summary>
            NotCategorized_ElectrodeAmplifierLinearity_1_come = 2684354903U,
            
            /// <summary>
            /// Value: 0x8800157
            /// </summary>
            Sim_Out_of_specification_ElectrodeAmplifierLinearity_1_go = 142606679U,
            
            /// <summary>
            /// Value: 0x88800157
            /// </summary>
            Sim_Out_of_specification_ElectrodeAmplifierLinearity_1_come = 2290090327U,
            
            /// <summary>
            /// Value: 0x20800157
            /// </summary>
            Sim_NotCategorized_ElectrodeAmplifierLinearity_1_go = 545259863U,
            
            /// <summary>
            /// Value: 0xA0800157
            /// </summary>
            Sim_NotCategorized_ElectrodeAmplifierLinearity_1_come = 2692743511U,
            
            /// <summary>
            /// Value: 0x200006C
            /// </summary>
            Check_ParaUploadActive_1_go = 33554540U,
            
            /// <summary>
            /// Value: 0x8200006C
            /// </summary>
            Check_ParaUploadActive_1_come = 2181038188U,
            
            /// <summary>
            /// Value: 0x2000006C
            /// </summary>
            NotCategorized_ParaUploadActive_1_go = 536871020U,
            
            /// <summary>
            /// Value: 0xA000006C
            /// </summary>
            NotCategorized_ParaUploadActive_1_come = 2684354668U,
            
            /// <summary>
            /// Value: 0x1000119
            /// </summary>
            Failure_ReferenceVoltage_1_go = 16777497U,
            
            /// <summary>
            /// Value: 0x81000119
            /// </summary>
            Failure_ReferenceVoltage_1_come = 2164261145U,
            
            /// <summary>
            /// Value: 0x20000119
            /// </summary>
            NotCategorized_ReferenceVoltage_1_go = 536871193U,
            
            /// <summary>
            /// Value: 0xA0000119
            /// </summary>
            NotCategorized_ReferenceVoltage_1_come = 2684354841U,
            
            /// <summary>
            /// Value: 0x1800119
            /// </summary>
            Sim_Failure_ReferenceVoltage_1_go = 25166105U,
            
            /// <summary>
            /// Value: 0x81800119
            /// </summary>
            Sim_Failure_ReferenceVoltage_1_come = 2172649753U,
            
            /// <summary>
            /// Value: 0x20800119
            /// </summary>
            Sim_NotCategorized_ReferenceVoltage_1_go = 545259801U,
            
            /// <summary>
            /// Value: 0xA0800119
            /// </summary>
            Sim_NotCategorized_ReferenceVoltage_1_come = 2692743449U,
            
            /// <summary>
            /// Value: 0x100000BD
            /// </summary>
            Information_DisplayBackupComparePerformed_1 = 268435645U,
            
            /// <summary>
            /// Value: 0x1000005A
            /// </summary>
            Information_ParameterReset_1 = 268435546U,
            
            /// <summary>
            /// Value: 0x1000015F
            /// </summary>
            Information_EPDAdjFail_1 = 268435807U,
            
            /// <summary>
            /// Value: 0x1000107
            /// </summary>
            Failure_IODiagCommunicationError_1_go = 16777479U,
            
            /// <summary>
            /// Value: 0x81000107
            /// </summary>
            Failure_IODiagCommunicationError_1_come = 2164261127U,
            
            /// <summary>
            /// Value: 0x20000107
            /// </summary>
            NotCategorized_IODiagCommunicationError_1_go = 536871175U,
            
            /// <summary>
            /// Value: 0xA0000107
            /// </summary>
            NotCategorized_IODiagCommunicationError_1_come = 2684354823U,
            
            /// <summary>
            /// Value: 0x1800107
            /// </summary>
            Sim_Failure_IODiagCommunicationError_1_go = 25166087U,
            
            /// <summary>
            /// Value: 0x81800107
            /// </summary>
            Sim_Failure_IODiagCommunicationError_1_come = 2172649735U,
            
            /// <summary>
            /// Value: 0x20800107
            /// </summary>
            Sim_NotCategorized_IODiagCommunicationError_1_go = 545259783U,
            
            /// <summary>
            /// Value: 0xA0800107
            /// </summary>
            Sim_NotCategorized_IODiagCommunicationError_1_come = 2692743431U,
            
            /// <summary>
            /// Value: 0x40000E2
            /// </summary>
            Maintenance_MemoryContentErrorReset_1_go = 67109090U,
            
            /// <summary>
            /// Value: 0x840000E2
            /// </summary>
            Maintenance_MemoryContentErrorReset_1_come = 2214592738U,
            
            /// <summary>
            /// Value: 0x200000E2
            /// </summary>
            NotCategorized_MemoryContentErrorReset_1_go = 536871138U,
            
            /// <summary>
            /// Value: 0xA00000E2
            /// </summary>
            NotCategorized_MemoryContentErrorReset_1_come = 2684354786U,
            
            /// <summary>
            /// Value: 0x100001BC
            /// </summary>
            Information_VerificationPassed_1 = 268435900U,
            
            /// <summary>
            /// Value: 0x10000AD
            /// </summary>
            Failure_ReadBackCurrentIsWrongAlarm_1_go = 16777389U,
            
            /// <summary>
            /// Value: 0x810000AD
            /// </summary>
            Failure_ReadBackCurrentIsWrongAlarm_1_come = 2164261037U,
            
            /// <summary>
            /// Value: 0x200000AD
            /// </summary>
            NotCategorized_ReadBackCurrentIsWrongAlarm_1_go = 536871085U,
            
            /// <summary>
            /// Value: 0xA00000AD
            /// </summary>
            NotCategorized_ReadBackCurrentIsWrongAlarm_1_come = 2684354733U,
            
            /// <summary>
            /// Value: 0x18000AD
            /// </summary>
            Sim_Failure_ReadBackCurrentIsWrongAlarm_1_go = 25165997U,
            
            /// <summary>
            /// Value: 0x818000AD
            /// </summary>
            Sim_Failure_ReadBackCurrentIsWrongAlarm_1_come = 2172649645U,
            
            /// <summary>
            /// Value: 0x208000AD
            /// </summary>
            Sim_NotCategorized_ReadBackCurrentIsWrongAlarm_1_go = 545259693U,
            
            /// <summary>
            /// Value: 0xA08000AD
            /// </summary>
            Sim_NotCategorized_ReadBackCurrentIsWrongAlarm_1_come = 2692743341U,
            
            /// <summary>
            /// Value: 0x1000099
            /// </summary>
            Failure_RangeCurrentOut_1_go = 16777369U,
            
            /// <summary>
            /// Value: 0x81000099
            /// </summary>
            Failure_RangeCurrentOut_1_come = 2164261017U,
            
            /// <summary>
            /// Value: 0x20000099
            /// </summary>
            NotCategorized_RangeCurrentOut_1_go = 536871065U,
            
            /// <summary>
            /// Value: 0xA0000099
            /// </summary>
            NotCategorized_RangeCurrentOut_1_come = 2684354713U,
            
            /// <summary>
            /// Value: 0x1800099
            /// </summary>
            Sim_Failure_RangeCurrentOut_1_go = 25165977U,
            
            /// <summary>
            /// Value: 0x81800099
            /// </summary>
            Sim_Failure_RangeCurrentOut_1_come = 2172649625U,
            
            /// <summary>
            /// Value: 0x20800099
            /// </summary>
            Sim_NotCategorized_RangeCurrentOut_1_go = 545259673U,
            
            /// <summary>
            /// Value: 0xA0800099
            /// </summary>
            Sim_NotCategorized_RangeCurrentOut_1_come = 2692743321U,
            
            /// <summary>
            /// Value: 0x4000099
            /// </summary>
            Maintenance_RangeCurrentOut_1_go = 67109017U,
            
            /// <summary>
            /// Value: 0x84000099
            /// </summary>
            Maintenance_RangeCurrentOut_1_come = 2214592665U,
            
            /// <summary>
            /// Value: 0x4800099
            /// </summary>
            Sim_Maintenance_RangeCurrentOut_1_go = 75497625U,
            
            /// <summary>
            /// Value: 0x84800099
            /// </summary>
            Sim_Maintenance_RangeCurrentOut_1_come = 2222981273U,
            
            /// <summary>
            /// Value: 0x2000099
            /// </summary>
            Check_RangeCurrentOut_1_go = 33554585U,
            
            /// <summary>
            /// Value: 0x82000099
            /// </summary>
            Check_RangeCurrentOut_1_come = 2181038233U,
            
            /// <summary>
            /// Value: 0x2800099
            /// </summary>
            Sim_Check_RangeCurrentOut_1_go = 41943193U,
            
            /// <summary>
            /// Value: 0x82800099
            /// </summary>
            Sim_Check_RangeCurrentOut_1_come = 2189426841U,
            
            /// <summary>
            /// Value: 0x8000099
            /// </summary>
            Out_of_specification_RangeCurrentOut_1_go = 134217881U,
            
            /// <summary>
            /// Value: 0x88000099
            /// </summary>
            Out_of_specification_RangeCurrentOut_1_come = 2281701529U,
            
            /// <summary>
            /// Value: 0x8800099
            /// </summary>
            Sim_Out_of_specification_RangeCurrentOut_1_go = 142606489U,
            
            /// <summary>
            /// Value: 0x88800099
            /// </summary>
            Sim_Out_of_specification_RangeCurrentOut_1_come = 2290090137U,
            
            /// <summary>
            /// Value: 0x1000067
            /// </summary>
            Failure_IncompatibleSWConfiguration_1_go = 16777319U,
            
            /// <summary>
            /// Value: 0x81000067
            /// </summary>
            Failure_IncompatibleSWConfiguration_1_come = 2164260967U,
            
            /// <summary>
            /// Value: 0x20000067
            /// </summary>
            NotCategorized_IncompatibleSWConfiguration_1_go = 536871015U,
            
            /// <summary>
            /// Value: 0xA0000067
            /// </summary>
            NotCategorized_IncompatibleSWConfiguration_1_come = 2684354663U,
            
            /// <summary>
            /// Value: 0x1800067
            /// </summary>
            Sim_Failure_IncompatibleSWConfiguration_1_go = 25165927U,
            
            /// <summary>
            /// Value: 0x81800067
            /// </summary>
            Sim_Failure_IncompatibleSWConfiguration_1_come = 2172649575U,
            
            /// <summary>
            /// Value: 0x20800067
            /// </summary>
            Sim_NotCategorized_IncompatibleSWConfiguration_1_go = 545259623U,
            
            /// <summary>
            /// Value: 0xA0800067
            /// </summary>
            Sim_NotCategorized_IncompatibleSWConfiguration_1_come = 2692743271U,
            
            /// <summary>
            /// Value: 0x100015C
            /// </summary>
            Failure_Electrode2Potential_1_go = 16777564U,
            
            /// <summary>
            /// Value: 0x8100015C
            /// </summary>
            Failure_Electrode2Potential_1_come = 2164261212U,
            
            /// <summary>
            /// Value: 0x2000015C
            /// </summary>
            NotCategorized_Electrode2Potential_1_go = 536871260U,
            
            /// <summary>
            /// Value: 0xA000015C
            /// </summary>
            NotCategorized_Electrode2Potential_1_come = 2684354908U,
            
            /// <summary>
            /// Value: 0x100000BA
            /// </summary>
            Information_DisplayBackupRestorePerformed_1 = 268435642U,
            
            /// <summary>
            /// Value: 0x200015E
            /// </summary>
            Check_DiagnosticSimulation_1_go = 33554782U,
            
            /// <summary>
            /// Value: 0x8200015E
            /// </summary>
            Check_DiagnosticSimulation_1_come = 2181038430U,
            
            /// <summary>
            /// Value: 0x2000015E
            /// </summary>
            NotCategorized_DiagnosticSimulation_1_go = 536871262U,
            
            /// <summary>
            /// Value: 0xA000015E
            /// </summary>
            NotCategorized_DiagnosticSimulation_1_come = 2684354910U,
            
            /// <summary>
            /// Value: 0x280015E
            /// </summary>
            Sim_Check_DiagnosticSimulation_1_go = 41943390U,
            
            /// <summary>
            /// Value: 0x8280015E
            /// </summary>
            Sim_Check_DiagnosticSimulation_1_come = 2189427038U,
            
            /// <summary>
            /// Value: 0x2080015E
            /// </summary>
            Sim_NotCategorized_DiagnosticSimulation_1_go = 545259870U,
            
            /// <summary>
            /// Value: 0xA080015E
            /// </summary>
            Sim_NotCategorized_DiagnosticSimulation_1_come = 2692743518U,
            
            /// <summary>
            /// Value: 0x100007F
            /// </summary>
            Failure_LPKErrorMBIsDetected_1_go = 16777343U,
            
            /// <summary>
            /// Value: 0x8100007F
            /// </summary>
            Failure_LPKErrorMBIsDetected_1_come = 2164260991U,
            
            /// <summary>
            /// Value: 0x2000007F
            /// </summary>
            NotCategorized_LPKErrorMBIsDetected_1_go = 536871039U,
            
            /// <summary>
            /// Value: 0xA000007F
            /// </summary>
            NotCategorized_LPKErrorMBIsDetected_1_come = 2684354687U,
            
            /// <summary>
            /// Value: 0x100001CD
            /// </summary>
            Information_VerificationFailSensor_1 = 268435917U,
            
            /// <summary>
            /// Value: 0x10000E1
            /// </summary>
            Failure_MemoryContentErrorPWD_1_go = 16777441U,
            
            /// <summary>
            /// Value: 0x810000E1
            /// </summary>
            Failure_MemoryContentErrorPWD_1_come = 2164261089U,
            
            /// <summary>
            /// Value: 0x200000E1
            /// </summary>
            NotCategorized_MemoryContentErrorPWD_1_go = 536871137U,
            
            /// <summary>
            /// Value: 0xA00000E1
            /// </summary>
            NotCategorized_MemoryContentErrorPWD_1_come = 2684354785U,
            
            /// <summary>
            /// Value: 0x18000E1
            /// </summary>
            Sim_Failure_MemoryContentErrorPWD_1_go = 25166049U,
            
            /// <summary>
            /// Value: 0x818000E1
            /// </summary>
            Sim_Failure_MemoryContentErrorPWD_1_come = 2172649697U,
            
            /// <summary>
            /// Value: 0x208000E1
            /// </summary>
            Sim_NotCategorized_MemoryContentErrorPWD_1_go = 545259745U,
            
            /// <summary>
            /// Value: 0xA08000E1
            /// </summary>
            Sim_NotCategorized_MemoryContentErrorPWD_1_come = 2692743393U,
            
            /// <summary>
            /// Value: 0x100015D
            /// </summary>
            Failure_DifferenceVoltage_1_go = 16777565U,
            
            /// <summary>
            /// Value: 0x8100015D
            /// </summary>
            Failure_DifferenceVoltage_1_come = 2164261213U,
            
            /// <summary>
            /// Value: 0x2000015D
            /// </summary>
            NotCategorized_DifferenceVoltage_1_go = 536871261U,
            
            /// <summary>
            /// Value: 0xA000015D
            /// </summary>
            NotCategorized_DifferenceVoltage_1_come = 2684354909U,
            
            /// <summary>
            /// Value: 0x100008B
            /// </summary>
            Failure_LastParaDownloadNotSuccessful_1_go = 16777355U,
            
            /// <summary>
            /// Value: 0x8100008B
            /// </summary>
            Failure_LastParaDownloadNotSuccessful_1_come = 2164261003U,
            
            /// <summary>
            /// Value: 0x2000008B
            /// </summary>
            NotCategorized_LastParaDownloadNotSuccessful_1_go = 536871051U,
            
            /// <summary>
            /// Value: 0xA000008B
            /// </summary>
            NotCategorized_LastParaDownloadNotSuccessful_1_come = 2684354699U,
            
            /// <summary>
            /// Value: 0x180008B
            /// </summary>
            Sim_Failure_LastParaDownloadNotSuccessful_1_go = 25165963U,
            
            /// <summary>
            /// Value: 0x8180008B
            /// </summary>
            Sim_Failure_LastParaDownloadNotSuccessful_1_come = 2172649611U,
            
            /// <summary>
            /// Value: 0x2080008B
            /// </summary>
            Sim_NotCategorized_LastParaDownloadNotSuccessful_1_go = 545259659U,
            
            /// <summary>
            /// Value: 0xA080008B
            /// </summary>
            Sim_NotCategorized_LastParaDownloadNotSuccessful_1_come = 2692743307U,
            
            /// <summary>
            /// Value: 0x8000158
            /// </summary>
            Out_of_specification_ElectrodeAmplifierNoise_1_go = 134218072U,
            
            /// <summary>
            /// Value: 0x88000158
            /// </summary>
            Out_of_specification_ElectrodeAmplifierNoise_1_come = 2281701720U,
            
            /// <summary>
            /// Value: 0x20000158
            /// </summary>
            NotCategorized_ElectrodeAmplifierNoise_1_go = 536871256U,
            
            /// <summary>
            /// Value: 0xA0000158
            /// </summary>
            NotCategorized_ElectrodeAmplifierNoise_1_come = 2684354904U,
            
            /// <summary>
            /// Value: 0x10000100
            /// </summary>
            Information_DisplayUserLevelChanged_1 = 268435712U,
            
            /// <summary>
            /// Value: 0x20001EE
            /// </summary>
            Check_VerificationActive_1_go = 33554926U,
            
            /// <summary>
            /// Value: 0x820001EE
            /// </summary>
            Check_VerificationActive_1_come = 2181038574U,
            
            /// <summary>
            /// Value: 0x200001EE
            /// </summary>
            NotCategorized_VerificationActive_1_go = 536871406U,
            
            /// <summary>
            /// Value: 0xA00001EE
            /// </summary>
            NotCategorized_VerificationActive_1_come = 2684355054U,
            
            /// <summary>
            /// Value: 0x28001EE
            /// </summary>
            Sim_Check_VerificationActive_1_go = 41943534U,
            
            /// <summary>
            /// Value: 0x828001EE
            /// </summary>
            Sim_Check_VerificationActive_1_come = 2189427182U,
            
            /// <summary>
            /// Value: 0x208001EE
            /// </summary>
            Sim_NotCategorized_VerificationActive_1_go = 545260014U,
            
            /// <summary>
            /// Value: 0xA08001EE
            /// </summary>
            Sim_NotCategorized_VerificationActive_1_come = 2692743662U,
            
            /// <summary>
            /// Value: 0x10000059
            /// </summary>
            Information_PowerOn_1 = 268435545U,
            
            /// <summary>
            /// Value: 0x10000C6
            /// </summary>
            Failure_FluidTempTooLow_1_go = 16777414U,
            
            /// <summary>
            /// Value: 0x810000C6
            /// </summary>
            Failure_FluidTempTooLow_1_come = 2164261062U,
            
            /// <summary>
            /// Value: 0x200000C6
            /// </summary>
            NotCategorized_FluidTempTooLow_1_go = 536871110U,
            
            /// <summary>
            /// Value: 0xA00000C6
            /// </summary>
            NotCategorized_FluidTempTooLow_1_come = 2684354758U,
            
            /// <summary>
            /// Value: 0x18000C6
            /// </summary>
            Sim_Failure_FluidTempTooLow_1_go = 25166022U,
            
            /// <summary>
            /// Value: 0x818000C6
            /// </summary>
            Sim_Failure_FluidTempTooLow_1_come = 2172649670U,
            
            /// <summary>
            /// Value: 0x208000C6
            /// </summary>
            Sim_NotCategorized_FluidTempTooLow_1_go = 545259718U,
            
            /// <summary>
            /// Value: 0xA08000C6
            /// </summary>
            Sim_NotCategorized_FluidTempTooLow_1_come = 2692743366U,
            
            /// <summary>
            /// Value: 0x40000C6
            /// </summary>
            Maintenance_FluidTempTooLow_1_go = 67109062U,
            
            /// <summary>
            /// Value: 0x840000C6
            /// </summary>
            Maintenance_FluidTempTooLow_1_come = 2214592710U,
            
            /// <summary>
            /// Value: 0x48000C6
            /// </summary>
            Sim_Maintenance_FluidTempTooLow_1_go = 75497670U,
            
            /// <summary>
            /// Value: 0x848000C6
            /// </summary>
            Sim_Maintenance_FluidTempTooLow_1_come = 2222981318U,
            
            /// <summary>
            /// Value: 0x20000C6
            /// </summary>
            Check_FluidTempTooLow_1_go = 33554630U,
            
            /// <summary>
            /// Value: 0x820000C6
            /// </summary>
            Check_FluidTempTooLow_1_come = 2181038278U,
            
            /// <summary>
            /// Value: 0x28000C6
            /// </summary>
            Sim_Check_FluidTempTooLow_1_go = 41943238U,
            
            /// <summary>
            /// Value: 0x828000C6
            /// </summary>
            Sim_Check_FluidTempTooLow_1_come = 2189426886U,
            
            /// <summary>
            /// Value: 0x80000C6
            /// </summary>
            Out_of_specification_FluidTempTooLow_1_go = 134217926U,
            
            /// <summary>
            /// Value: 0x880000C6
            /// </summary>
            Out_of_specification_FluidTempTooLow_1_come = 2281701574U,
            
            /// <summary>
            /// Value: 0x88000C6
            /// </summary>
            Sim_Out_of_specification_FluidTempTooLow_1_go = 142606534U,
            
            /// <summary>
            /// Value: 0x888000C6
            /// </summary>
            Sim_Out_of_specification_FluidTempTooLow_1_come = 2290090182U,
            
            /// <summary>
            /// Value: 0x10000C3
            /// </summary>
            Failure_ElecTempTooHigh_1_go = 16777411U,
            
            /// <summary>
            /// Value: 0x810000C3
            /// </summary>
            Failure_ElecTempTooHigh_1_come = 2164261059U,
            
            /// <summary>
            /// Value: 0x200000C3
            /// </summary>
            NotCategorized_ElecTempTooHigh_1_go = 536871107U,
            
            /// <summary>
            /// Value: 0xA00000C3
            /// </summary>
            NotCategorized_ElecTempTooHigh_1_come = 2684354755U,
            
            /// <summary>
            /// Value: 0x18000C3
            /// </summary>
            Sim_Failure_ElecTempTooHigh_1_go = 25166019U,
            
            /// <summary>
            /// Value: 0x818000C3
            /// </summary>
            Sim_Failure_ElecTempTooHigh_1_come = 2172649667U,
            
            /// <summary>
            /// Value: 0x208000C3
            /// </summary>
            Sim_NotCategorized_ElecTempTooHigh_1_go = 545259715U,
            
            /// <summary>
            /// Value: 0xA08000C3
            /// </summary>
            Sim_NotCategorized_ElecTempTooHigh_1_come = 2692743363U,
            
            /// <summary>
            /// Value: 0x40000C3
            /// </summary>
            Maintenance_ElecTempTooHigh_1_go = 67109059U,
            
            /// <summary>
            /// Value: 0x840000C3
            /// </summary>
            Maintenance_ElecTempTooHigh_1_come = 2214592707U,
            
            /// <summary>
            /// Value: 0x48000C3
            /// </summary>
            Sim_Maintenance_ElecTempTooHigh_1_go = 75497667U,
            
            /// <summary>
            /// Value: 0x848000C3
            /// </summary>
            Sim_Maintenance_ElecTempTooHigh_1_come = 2222981315U,
            
            /// <summary>
            /// Value: 0x20000C3
            /// </summary>
            Check_ElecTempTooHigh_1_go = 33554627U,
            
            /// <summary>
            /// Value: 0x820000C3
            /// </summary>
            Check_ElecTempTooHigh_1_come = 2181038275U,
            
            /// <summary>
            /// Value: 0x28000C3
            /// </summary>
            Sim_Check_ElecTempTooHigh_1_go = 41943235U,
            
            /// <summary>
            /// Value: 0x828000C3
            /// </summary>
            Sim_Check_ElecTempTooHigh_1_come = 2189426883U,
            
            /// <summary>
            /// Value: 0x80000C3
            /// </summary>
            Out_of_specification_ElecTempTooHigh_1_go = 134217923U,
            
            /// <summary>
            /// Value: 0x880000C3
            /// </summary>
            Out_of_specification_ElecTempTooHigh_1_come = 2281701571U,
            
            /// <summary>
            /// Value: 0x88000C3
            /// </summary>
            Sim_Out_of_specification_ElecTempTooHigh_1_go = 142606531U,
            
            /// <summary>
            /// Value: 0x888000C3
            /// </summary>
            Sim_Out_of_specification_ElecTempTooHigh_1_come = 2290090179U,
            
            /// <summary>
            /// Value: 0x1000014F
            /// </summary>
            Information_FirmwareChange_1 = 268435791U,
            
            /// <summary>
            /// Value: 0x10000097
            /// </summary>
            Information_HistoryReset_1 = 268435607U,
            
            /// <summary>
            /// Value: 0x10000169
            /// </summary>
            Information_WrongWebserverLogin_1 = 268435817U,
            
            /// <summary>
            /// Value: 0x100011C
            /// </summary>
            Failure_CoilOpen_1_go = 16777500U,
            
            /// <summary>
            /// Value: 0x8100011C
            /// </summary>
            Failure_CoilOpen_1_come = 2164261148U,
            
            /// <summary>
            /// Value: 0x2000011C
            /// </summary>
            NotCategorized_CoilOpen_1_go = 536871196U,
            
            /// <summary>
            /// Value: 0xA000011C
            /// </summary>
            NotCategorized_CoilOpen_1_come = 2684354844U,
            
            /// <summary>
            /// Value: 0x180011C
            /// </summary>
            Sim_Failure_CoilOpen_1_go = 25166108U,
            
            /// <summary>
            /// Value: 0x8180011C
            /// </summary>
            Sim_Failure_CoilOpen_1_come = 2172649756U,
            
            /// <summary>
            /// Value: 0x2080011C
            /// </summary>
            Sim_NotCategorized_CoilOpen_1_go = 545259804U,
            
            /// <summary>
            /// Value: 0xA080011C
            /// </summary>
            Sim_NotCategorized_CoilOpen_1_come = 2692743452U,
            
            /// <summary>
            /// Value: 0x1000060
            /// </summary>
            Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 16777312U,
            
            /// <summary>
            /// Value: 0x81000060
            /// </summary>
            Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2164260960U,
            
            /// <summary>
            /// Value: 0x20000060
            /// </summary>
            NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 536871008U,
            
            /// <summary>
            /// Value: 0xA0000060
            /// </summary>
            NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2684354656U,
            
            /// <summary>
            /// Value: 0x1800060
            /// </summary>
            Sim_Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 25165920U,
            
            /// <summary>
            /// Value: 0x81800060
            /// </summary>
            Sim_Failure_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2172649568U,
            
            /// <summary>
            /// Value: 0x20800060
            /// </summary>
            Sim_NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_go = 545259616U,
            
            /// <summary>
            /// Value: 0xA0800060
            /// </summary>
            Sim_NotCategorized_ConfigurationSetIncompatibleToPresentSWVersion_1_come = 2692743264U,
        }
    }
}
