/*
 * Creates the menu and image data objects for one offline dataset session container, with one
 * public instance field per object. Each field is built by passing its matching _Attrs member to
 * the EDDMenuDataObject or EDDImageDataObject constructor. C# instance field initializers cannot
 * reference instance members, so every _Attrs member named here must be static and is ready before
 * the first container is constructed. Within this part the initializers run top to bottom, and
 * they run before the HARTOfflineSessionBase constructor starts, so base-class constructor code
 * already sees every field assigned. Each container gets its own objects; only the static
 * attribute members are shared between instances.
 */
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectBase;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    /// <summary>
    /// The menu structure for the dataset based offline session of the current APP version
    /// </summary>
    public partial class DatasetSessionOfflineMenuContainer : HARTOfflineSessionBase {
        
        /// <summary>
        /// Built from the static OfflineIdentificationAreaMenu_Attrs member. Like every field in
        /// this part, it is public and not readonly, so any code holding the container can assign a
        /// different object later. That replaces only this field and does not run the initializer
        /// again.
        /// </summary>
        public EDDMenuDataObject OfflineIdentificationAreaMenu = new EDDMenuDataObject(OfflineIdentificationAreaMenu_Attrs);
        
        /// <summary>
        /// A separate object from the field above, even though the two names differ only in their
        /// last word. Neither initializer reads the other field, so their relative order does not
        /// affect either object.
        /// </summary>
        public EDDMenuDataObject OfflineIdentificationAreaParameters = new EDDMenuDataObject(OfflineIdentificationAreaParameters_Attrs);
        
        /// <summary>
        /// The view menu names the image object 'Image' which should be displayed in the header area on the left.
        /// </summary>
        public EDDMenuDataObject IdentificationAreaMenuImageLeft = new EDDMenuDataObject(IdentificationAreaMenuImageLeft_Attrs);
        
        /// <summary>
        /// The view menu names the image object 'Image' which should be displayed in the header area on the right.
        /// </summary>
        public EDDMenuDataObject IdentificationAreaMenuImageRight = new EDDMenuDataObject(IdentificationAreaMenuImageRight_Attrs);
        
        /// <summary>
        /// The only menu whose name mentions a device image. The image object Root_Image is
        /// declared separately further down, and no statement in this part connects the two.
        /// </summary>
        public EDDMenuDataObject RootPageWithDeviceImage = new EDDMenuDataObject(RootPageWithDeviceImage_Attrs);
        
        /// <summary>
        /// The last menu with a plain name before the numbered Offline_ sequence that starts on the
        /// next field.
        /// </summary>
        public EDDMenuDataObject OfflineDeviceMenu = new EDDMenuDataObject(OfflineDeviceMenu_Attrs);
        
        /// <summary>
        /// From here through Offline_Expert_2144664700_0_1, fields are ordered by the first number
        /// in each name, ascending from 23068010 to 2144664700. The only exceptions are the
        /// Offline_Record_ fields, each placed right after the field whose first number equals its
        /// own second number. Because initializers run top to bottom, this listing order is also
        /// the construction order within this part.
        /// </summary>
        public EDDMenuDataObject Offline_ArbitraryUnitsPage_23068010_358753815_1 = new EDDMenuDataObject(Offline_ArbitraryUnitsPage_23068010_358753815_1_Attrs);
        
        /// <summary>
        /// Shares 1153713834 with Offline_Display_1153713834_1654082446_1, where that number comes
        /// first. Many second numbers in this list reappear as another field's first number in this
        /// way, but a shared number creates no reference between the two objects in this code.
        /// </summary>
        public EDDMenuDataObject Offline_DisplayPage_35783678_1153713834_1 = new EDDMenuDataObject(Offline_DisplayPage_35783678_1153713834_1_Attrs);
        
        /// <summary>
        /// Its second number, 235662438, starts no field in this list. The only other field that
        /// uses it is Offline_CoatingTestPointsPage_1903038356_235662438_1.
        /// </summary>
        public EDDMenuDataObject Offline_MSPTestPointsPage_37763752_235662438_1 = new EDDMenuDataObject(Offline_MSPTestPointsPage_37763752_235662438_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTDeviceInfoPage2_63136101_1961183064_1 = new EDDMenuDataObject(Offline_HARTDeviceInfoPage2_63136101_1961183064_1_Attrs);
        
        /// <summary>
        /// 470353988 never appears as a first number here; it is the second number of this field,
        /// Offline_OutputValuesExpert_1330342154_470353988_1 and
        /// Offline_ProcessValuesExpert_1404910661_470353988_1. This field's first number, 82923521,
        /// returns as the second number of Offline_TotalizersExpertPage_113843373_82923521_1.
        /// </summary>
        public EDDMenuDataObject Offline_TotalizersExpert_82923521_470353988_1 = new EDDMenuDataObject(Offline_TotalizersExpert_82923521_470353988_1_Attrs);
        
        public EDDMenuDataObject Offline_AmpSettings_96644608_1594876506_1 = new EDDMenuDataObject(Offline_AmpSettings_96644608_1594876506_1_Attrs);
        
        public EDDMenuDataObject Offline_PlantFormulaNames_103143768_324958438_1 = new EDDMenuDataObject(Offline_PlantFormulaNames_103143768_324958438_1_Attrs);
        
        /// <summary>
        /// 2144664700 is the second number of seven fields: this one, Application, Communication,
        /// System, Output, Sensors and DiagnosticsExpert. It is the first number only of
        /// Offline_Expert_2144664700_0_1.
        /// </summary>
        public EDDMenuDataObject Offline_ExpertPage_112223848_2144664700_1 = new EDDMenuDataObject(Offline_ExpertPage_112223848_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInfoPage_112462337_257645326_1 = new EDDMenuDataObject(Offline_HARTInfoPage_112462337_257645326_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalizersExpertPage_113843373_82923521_1 = new EDDMenuDataObject(Offline_TotalizersExpertPage_113843373_82923521_1_Attrs);
        
        public EDDMenuDataObject Offline_Administration_121608337_1645818079_1 = new EDDMenuDataObject(Offline_Administration_121608337_1645818079_1_Attrs);
        
        public EDDMenuDataObject Offline_CalibrationPage_122689261_588563044_1 = new EDDMenuDataObject(Offline_CalibrationPage_122689261_588563044_1_Attrs);
        
        public EDDMenuDataObject Offline_PlantFormulaValues_125914508_324958438_1 = new EDDMenuDataObject(Offline_PlantFormulaValues_125914508_324958438_1_Attrs);
        
        /// <summary>
        /// One of two fields named Offline_ElectrodeCleaningCircuitry. The other,
        /// Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1, carries this field's first
        /// number as its second number. Only the full field name tells the two apart, so any
        /// reference to one must spell out the numbers.
        /// </summary>
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1 = new EDDMenuDataObject(Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1_Attrs);
        
        /// <summary>
        /// Its first number, 154751816, returns as the second number of
        /// Offline_EmptyPipeDetPage_373016845_154751816_1. The similarly named
        /// Offline_EmptyPipeDetectionSelection fields use entirely different numbers.
        /// </summary>
        public EDDMenuDataObject Offline_EmptyPipeDetection_154751816_1142674156_1 = new EDDMenuDataObject(Offline_EmptyPipeDetection_154751816_1142674156_1_Attrs);
        
        public EDDMenuDataObject Offline_CoatingPropertiesPage_161936126_1635201968_1 = new EDDMenuDataObject(Offline_CoatingPropertiesPage_161936126_1635201968_1_Attrs);
        
        public EDDMenuDataObject Offline_DisplayOperationPage_169684237_1654082446_1 = new EDDMenuDataObject(Offline_DisplayOperationPage_169684237_1654082446_1_Attrs);
        
        public EDDMenuDataObject Offline_SpecialFormulas_173873252_324958438_1 = new EDDMenuDataObject(Offline_SpecialFormulas_173873252_324958438_1_Attrs);
        
        public EDDMenuDataObject Offline_SensorAdjustment_176192172_1645818079_1 = new EDDMenuDataObject(Offline_SensorAdjustment_176192172_1645818079_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagConfigSensorPage_179405395_672244097_1 = new EDDMenuDataObject(Offline_DiagConfigSensorPage_179405395_672244097_1_Attrs);
        
        public EDDMenuDataObject Offline_DisplayExpert_203433788_1354255253_1 = new EDDMenuDataObject(Offline_DisplayExpert_203433788_1354255253_1_Attrs);
        
        /// <summary>
        /// The three SimulationPage fields appear in the order 3, 2, 1 because the list follows
        /// their first numbers (232086691, 343566690, 455046690), not the page digit. All three
        /// share the second number 396879129, which starts no field.
        /// </summary>
        public EDDMenuDataObject Offline_SimulationPage3_232086691_396879129_1 = new EDDMenuDataObject(Offline_SimulationPage3_232086691_396879129_1_Attrs);
        
        public EDDMenuDataObject Offline_DeviceInfoExpert_233893268_2062307054_1 = new EDDMenuDataObject(Offline_DeviceInfoExpert_233893268_2062307054_1_Attrs);
        
        public EDDMenuDataObject Offline_EventHandlingPage_234410917_414131171_1 = new EDDMenuDataObject(Offline_EventHandlingPage_234410917_414131171_1_Attrs);
        
        public EDDMenuDataObject Offline_Operation_241654728_1654082446_1 = new EDDMenuDataObject(Offline_Operation_241654728_1654082446_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInfo_257645326_856299787_1 = new EDDMenuDataObject(Offline_HARTInfo_257645326_856299787_1_Attrs);
        
        public EDDMenuDataObject Offline_InventoryCounterPage_310972542_1963813280_1 = new EDDMenuDataObject(Offline_InventoryCounterPage_310972542_1963813280_1_Attrs);
        
        /// <summary>
        /// Has the same readable name as Offline_PFSOutputSelection_479315506_312763988_1 further
        /// down, whose second number is this field's first number, 312763988. They are two objects
        /// built from two attribute members.
        /// </summary>
        public EDDMenuDataObject Offline_PFSOutputSelection_312763988_1121424190_1 = new EDDMenuDataObject(Offline_PFSOutputSelection_312763988_1121424190_1_Attrs);
        
        /// <summary>
        /// One of two Offline_PlantFormulas fields. Its first number, 324958438, is the second
        /// number of the other one (474537245_324958438) and also of PlantFormulaNames,
        /// PlantFormulaValues, SpecialFormulas, MessageFormulas and MessageNumbers.
        /// </summary>
        public EDDMenuDataObject Offline_PlantFormulas_324958438_1354255253_1 = new EDDMenuDataObject(Offline_PlantFormulas_324958438_1354255253_1_Attrs);
        
        public EDDMenuDataObject Offline_SimulationPage2_343566690_396879129_1 = new EDDMenuDataObject(Offline_SimulationPage2_343566690_396879129_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagConfigConfigPage_343683031_672244097_1 = new EDDMenuDataObject(Offline_DiagConfigConfigPage_343683031_672244097_1_Attrs);
        
        /// <summary>
        /// Here the link between two same-named fields runs the other way. This field's second
        /// number, 1768281044, is the first number of the other
        /// Offline_HeartbeatBaseSettingsExpert, whose own second number, 129948740, starts no
        /// field.
        /// </summary>
        public EDDMenuDataObject Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1 = new EDDMenuDataObject(Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs);
        
        public EDDMenuDataObject Offline_ArbitraryUnits_358753815_1012299316_1 = new EDDMenuDataObject(Offline_ArbitraryUnits_358753815_1012299316_1_Attrs);
        
        public EDDMenuDataObject Offline_OutputValues_359665482_1854475706_1 = new EDDMenuDataObject(Offline_OutputValues_359665482_1854475706_1_Attrs);
        
        public EDDMenuDataObject Offline_EmptyPipeDetPage_373016845_154751816_1 = new EDDMenuDataObject(Offline_EmptyPipeDetPage_373016845_154751816_1_Attrs);
        
        public EDDMenuDataObject Offline_CurrentOutputXSelection_399067624_1722825862_1 = new EDDMenuDataObject(Offline_CurrentOutputXSelection_399067624_1722825862_1_Attrs);
        
        /// <summary>
        /// Paired by name with Offline_CDIEthernetConfig_816274758_399072945_1, which takes
        /// 399072945 as its second number. The second number here, 1342548974, is the first number
        /// of Offline_Communication_1342548974_2144664700_1.
        /// </summary>
        public EDDMenuDataObject Offline_CDIEthernetConfig_399072945_1342548974_1 = new EDDMenuDataObject(Offline_CDIEthernetConfig_399072945_1342548974_1_Attrs);
        
        public EDDMenuDataObject Offline_EventHandling_414131171_1354255253_1 = new EDDMenuDataObject(Offline_EventHandling_414131171_1354255253_1_Attrs);
        
        public EDDMenuDataObject Offline_LowFlowCutoffPage_437986299_956782817_1 = new EDDMenuDataObject(Offline_LowFlowCutoffPage_437986299_956782817_1_Attrs);
        
        public EDDMenuDataObject Offline_SimulationPage1_455046690_396879129_1 = new EDDMenuDataObject(Offline_SimulationPage1_455046690_396879129_1_Attrs);
        
        public EDDMenuDataObject Offline_PlantFormulas_474537245_324958438_1 = new EDDMenuDataObject(Offline_PlantFormulas_474537245_324958438_1_Attrs);
        
        public EDDMenuDataObject Offline_PFSOutputPageExpert_476010285_1292735780_1 = new EDDMenuDataObject(Offline_PFSOutputPageExpert_476010285_1292735780_1_Attrs);
        
        public EDDMenuDataObject Offline_PFSOutputSelection_479315506_312763988_1 = new EDDMenuDataObject(Offline_PFSOutputSelection_479315506_312763988_1_Attrs);
        
        public EDDMenuDataObject Offline_Display_1_559235389_1202910706_1 = new EDDMenuDataObject(Offline_Display_1_559235389_1202910706_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTOutputOutputPage_563333717_1490216632_1 = new EDDMenuDataObject(Offline_HARTOutputOutputPage_563333717_1490216632_1_Attrs);
        
        /// <summary>
        /// Shares its name with Offline_EmptyPipeDetectionSelection_1706249590_563428578_1, whose
        /// second number is this field's first number. Its own second number, 1121424190, is the
        /// first number of Offline_Setup_1121424190_0_1.
        /// </summary>
        public EDDMenuDataObject Offline_EmptyPipeDetectionSelection_563428578_1121424190_1 = new EDDMenuDataObject(Offline_EmptyPipeDetectionSelection_563428578_1121424190_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTConfig_571315688_856299787_1 = new EDDMenuDataObject(Offline_HARTConfig_571315688_856299787_1_Attrs);
        
        public EDDMenuDataObject Offline_Calibration_588563044_1828870972_1 = new EDDMenuDataObject(Offline_Calibration_588563044_1828870972_1_Attrs);
        
        public EDDMenuDataObject Offline_SensorAdjustmentExpertPage_593382011_732696324_1 = new EDDMenuDataObject(Offline_SensorAdjustmentExpertPage_593382011_732696324_1_Attrs);
        
        public EDDMenuDataObject Offline_SystemUnits_605470556_1645818079_1 = new EDDMenuDataObject(Offline_SystemUnits_605470556_1645818079_1_Attrs);
        
        public EDDMenuDataObject Offline_SensPropertiesPage_609670868_1635201968_1 = new EDDMenuDataObject(Offline_SensPropertiesPage_609670868_1635201968_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagnosticConfig_672244097_1342548974_1 = new EDDMenuDataObject(Offline_DiagnosticConfig_672244097_1342548974_1_Attrs);
        
        public EDDMenuDataObject Offline_CommonPFSPageExpert_681381843_1292735780_1 = new EDDMenuDataObject(Offline_CommonPFSPageExpert_681381843_1292735780_1_Attrs);
        
        public EDDMenuDataObject Offline_MessageFormulas_691475899_324958438_1 = new EDDMenuDataObject(Offline_MessageFormulas_691475899_324958438_1_Attrs);
        
        public EDDMenuDataObject Offline_ManagementPage_693853669_1978406533_1 = new EDDMenuDataObject(Offline_ManagementPage_693853669_1978406533_1_Attrs);
        
        /// <summary>
        /// First of three TotalInventoryCounterPage fields that differ only in the trailing 1, 2 or
        /// 3. Each is a distinct object built from its own _1, _2 or _3 attribute member. The same
        /// trailing digits recur on the TotalInventoryCounter, TotalInventoryCounterExpert and
        /// TotalInventoryCounterExpertPage triples and on the TotalInventoryCounter_Menu_Instance
        /// fields.
        /// </summary>
        public EDDMenuDataObject Offline_TotalInventoryCounterPage_697036366_902103066_1 = new EDDMenuDataObject(Offline_TotalInventoryCounterPage_697036366_902103066_1_Attrs);
        
        /// <summary>
        /// The trailing 2 is its only difference from the field above. Adding a fourth member to
        /// such a triple needs a matching _4 attribute member to exist, or the initializer will not
        /// compile.
        /// </summary>
        public EDDMenuDataObject Offline_TotalInventoryCounterPage_697036366_902103066_2 = new EDDMenuDataObject(Offline_TotalInventoryCounterPage_697036366_902103066_2_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterPage_697036366_902103066_3 = new EDDMenuDataObject(Offline_TotalInventoryCounterPage_697036366_902103066_3_Attrs);
        
        public EDDMenuDataObject Offline_CalibrationHistoryPage_702886861_690891200_1 = new EDDMenuDataObject(Offline_CalibrationHistoryPage_702886861_690891200_1_Attrs);
        
        public EDDMenuDataObject Offline_CurrentOutXExpert_712628691_1527585532_1 = new EDDMenuDataObject(Offline_CurrentOutXExpert_712628691_1527585532_1_Attrs);
        
        public EDDMenuDataObject Offline_SensorAdjustmentExpert_732696324_1828870972_1 = new EDDMenuDataObject(Offline_SensorAdjustmentExpert_732696324_1828870972_1_Attrs);
        
        public EDDMenuDataObject Offline_SensorAdjustmentPage_753900842_176192172_1 = new EDDMenuDataObject(Offline_SensorAdjustmentPage_753900842_176192172_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagnosticsExpertPage_775692139_2062307054_1 = new EDDMenuDataObject(Offline_DiagnosticsExpertPage_775692139_2062307054_1_Attrs);
        
        public EDDMenuDataObject Offline_CDIEthernetConfig_816274758_399072945_1 = new EDDMenuDataObject(Offline_CDIEthernetConfig_816274758_399072945_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTOutput_856299787_1342548974_1 = new EDDMenuDataObject(Offline_HARTOutput_856299787_1342548974_1_Attrs);
        
        /// <summary>
        /// One of four numbered fields whose second number is 0; the others are
        /// Offline_Setup_1121424190_0_1, Offline_DisplayOperation_1654082446_0_1 and
        /// Offline_Expert_2144664700_0_1. Example: Offline_DeviceInfoPage1_1692626498_1961183064_1
        /// leads by its second number to Offline_DeviceInfo_1961183064_862378087_1, and 862378087
        /// leads here.
        /// </summary>
        public EDDMenuDataObject Offline_Diagnostics_862378087_0_1 = new EDDMenuDataObject(Offline_Diagnostics_862378087_0_1_Attrs);
        
        /// <summary>
        /// 882533553 is the second number of Offline_InventoryCounter_1963813280_882533553_1 and of
        /// all three TotalInventoryCounterExpert fields. This field's own second number,
        /// 2144664700, ties it to Offline_Expert_2144664700_0_1.
        /// </summary>
        public EDDMenuDataObject Offline_Application_882533553_2144664700_1 = new EDDMenuDataObject(Offline_Application_882533553_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounter_902103066_1645818079_1 = new EDDMenuDataObject(Offline_TotalInventoryCounter_902103066_1645818079_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounter_902103066_1645818079_2 = new EDDMenuDataObject(Offline_TotalInventoryCounter_902103066_1645818079_2_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounter_902103066_1645818079_3 = new EDDMenuDataObject(Offline_TotalInventoryCounter_902103066_1645818079_3_Attrs);
        
        /// <summary>
        /// The HARTBurstConfigXPage and Offline_Record_BurstMessage fields alternate _1, _1, _2,
        /// _2, _3, _3. Each Record field takes 937555571 as its second number and sits right after
        /// the page with that first number and the same trailing digit. This breaks the ascending
        /// order, because 422542104 is smaller than the numbers around it.
        /// </summary>
        public EDDMenuDataObject Offline_HARTBurstConfigXPage_937555571_1762106666_1 = new EDDMenuDataObject(Offline_HARTBurstConfigXPage_937555571_1762106666_1_Attrs);
        
        public EDDMenuDataObject Offline_Record_BurstMessage_422542104_937555571_1 = new EDDMenuDataObject(Offline_Record_BurstMessage_422542104_937555571_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTBurstConfigXPage_937555571_1762106666_2 = new EDDMenuDataObject(Offline_HARTBurstConfigXPage_937555571_1762106666_2_Attrs);
        
        public EDDMenuDataObject Offline_Record_BurstMessage_422542104_937555571_2 = new EDDMenuDataObject(Offline_Record_BurstMessage_422542104_937555571_2_Attrs);
        
        public EDDMenuDataObject Offline_HARTBurstConfigXPage_937555571_1762106666_3 = new EDDMenuDataObject(Offline_HARTBurstConfigXPage_937555571_1762106666_3_Attrs);
        
        public EDDMenuDataObject Offline_Record_BurstMessage_422542104_937555571_3 = new EDDMenuDataObject(Offline_Record_BurstMessage_422542104_937555571_3_Attrs);
        
        public EDDMenuDataObject Offline_LowFlowCutoff_956782817_1142674156_1 = new EDDMenuDataObject(Offline_LowFlowCutoff_956782817_1142674156_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessVariablesAdjustment_995442909_732696324_1 = new EDDMenuDataObject(Offline_ProcessVariablesAdjustment_995442909_732696324_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInputSelection_1004902476_1121424190_1 = new EDDMenuDataObject(Offline_HARTInputSelection_1004902476_1121424190_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessAdjustmentPage_1005184094_995442909_1 = new EDDMenuDataObject(Offline_ProcessAdjustmentPage_1005184094_995442909_1_Attrs);
        
        public EDDMenuDataObject Offline_SystemUnitsExpert_1012299316_1828870972_1 = new EDDMenuDataObject(Offline_SystemUnitsExpert_1012299316_1828870972_1_Attrs);
        
        public EDDMenuDataObject Offline_ExternalCompensationPage_1016403727_2037851406_1 = new EDDMenuDataObject(Offline_ExternalCompensationPage_1016403727_2037851406_1_Attrs);
        
        public EDDMenuDataObject Offline_SetupPage_1072054479_1121424190_1 = new EDDMenuDataObject(Offline_SetupPage_1072054479_1121424190_1_Attrs);
        
        /// <summary>
        /// Example chain ending here: Offline_CurrentOutputXSelection_399067624_1722825862_1 has
        /// second number 1722825862. That is the first number of
        /// Offline_CurrentOutputSelection_1722825862_1121424190_1, whose second number, 1121424190,
        /// is this field's first number.
        /// </summary>
        public EDDMenuDataObject Offline_Setup_1121424190_0_1 = new EDDMenuDataObject(Offline_Setup_1121424190_0_1_Attrs);
        
        /// <summary>
        /// One of two Offline_LowFlowCutOffSelection fields. This field's second number,
        /// 1652693260, is the first number of the other one, whose own second number, 1121424190,
        /// is shared with the Setup fields.
        /// </summary>
        public EDDMenuDataObject Offline_LowFlowCutOffSelection_1121630497_1652693260_1 = new EDDMenuDataObject(Offline_LowFlowCutOffSelection_1121630497_1652693260_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessValues_1135896965_1854475706_1 = new EDDMenuDataObject(Offline_ProcessValues_1135896965_1854475706_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessParameters_1142674156_1828870972_1 = new EDDMenuDataObject(Offline_ProcessParameters_1142674156_1828870972_1_Attrs);
        
        public EDDMenuDataObject Offline_Display_1153713834_1654082446_1 = new EDDMenuDataObject(Offline_Display_1153713834_1654082446_1_Attrs);
        
        public EDDMenuDataObject Offline_MessageNumbers_1157377631_324958438_1 = new EDDMenuDataObject(Offline_MessageNumbers_1157377631_324958438_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessValuesExpertPage_1183723861_1404910661_1 = new EDDMenuDataObject(Offline_ProcessValuesExpertPage_1183723861_1404910661_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInput_1187103560_1342548974_1 = new EDDMenuDataObject(Offline_HARTInput_1187103560_1342548974_1_Attrs);
        
        public EDDMenuDataObject Offline_Output1Page_1192274389_359665482_1 = new EDDMenuDataObject(Offline_Output1Page_1192274389_359665482_1_Attrs);
        
        public EDDMenuDataObject Offline_DisplaySetup_1202910706_1645818079_1 = new EDDMenuDataObject(Offline_DisplaySetup_1202910706_1645818079_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInputConfiguration_1209813798_1187103560_1 = new EDDMenuDataObject(Offline_HARTInputConfiguration_1209813798_1187103560_1_Attrs);
        
        /// <summary>
        /// One of two Offline_ElectrodeCleaningCircuitryExpert fields. Its second number,
        /// 2069389091, is the first number of the other one, which is declared much later because
        /// the list follows first numbers.
        /// </summary>
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1 = new EDDMenuDataObject(Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInputInput_1231377116_1187103560_1 = new EDDMenuDataObject(Offline_HARTInputInput_1231377116_1187103560_1_Attrs);
        
        public EDDMenuDataObject Offline_AdditionalPFSPageExpert_1289188113_1292735780_1 = new EDDMenuDataObject(Offline_AdditionalPFSPageExpert_1289188113_1292735780_1_Attrs);
        
        /// <summary>
        /// 1292735780 is the second number of PFSOutputPageExpert, CommonPFSPageExpert and
        /// AdditionalPFSPageExpert. This field's second number, 1527585532, is the first number of
        /// Offline_Output_1527585532_2144664700_1.
        /// </summary>
        public EDDMenuDataObject Offline_PulseFreqStatOutExpert_1292735780_1527585532_1 = new EDDMenuDataObject(Offline_PulseFreqStatOutExpert_1292735780_1527585532_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalizerPage_1307359205_1656662337_1 = new EDDMenuDataObject(Offline_TotalizerPage_1307359205_1656662337_1_Attrs);
        
        public EDDMenuDataObject Offline_OutputValuesExpert_1330342154_470353988_1 = new EDDMenuDataObject(Offline_OutputValuesExpert_1330342154_470353988_1_Attrs);
        
        public EDDMenuDataObject Offline_Communication_1342548974_2144664700_1 = new EDDMenuDataObject(Offline_Communication_1342548974_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_System_1354255253_2144664700_1 = new EDDMenuDataObject(Offline_System_1354255253_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_AmpSettingsPage_1366316138_96644608_1 = new EDDMenuDataObject(Offline_AmpSettingsPage_1366316138_96644608_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterExpert_1403155563_882533553_1 = new EDDMenuDataObject(Offline_TotalInventoryCounterExpert_1403155563_882533553_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterExpert_1403155563_882533553_2 = new EDDMenuDataObject(Offline_TotalInventoryCounterExpert_1403155563_882533553_2_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterExpert_1403155563_882533553_3 = new EDDMenuDataObject(Offline_TotalInventoryCounterExpert_1403155563_882533553_3_Attrs);
        
        public EDDMenuDataObject Offline_ProcessValuesExpert_1404910661_470353988_1 = new EDDMenuDataObject(Offline_ProcessValuesExpert_1404910661_470353988_1_Attrs);
        
        public EDDMenuDataObject Offline_CDIDeviceInfoPage_1438133376_1961183064_1 = new EDDMenuDataObject(Offline_CDIDeviceInfoPage_1438133376_1961183064_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagConfigProcessPage_1440788645_672244097_1 = new EDDMenuDataObject(Offline_DiagConfigProcessPage_1440788645_672244097_1_Attrs);
        
        public EDDMenuDataObject Offline_OutputValuesExpertPage1_1456564543_1330342154_1 = new EDDMenuDataObject(Offline_OutputValuesExpertPage1_1456564543_1330342154_1_Attrs);
        
        /// <summary>
        /// Tracing the numbers from here: 1767103922 starts
        /// Offline_EventClassConfiguration_1767103922_414131171_1, 414131171 starts
        /// Offline_EventHandling_414131171_1354255253_1, 1354255253 starts
        /// Offline_System_1354255253_2144664700_1, and 2144664700 starts
        /// Offline_Expert_2144664700_0_1, whose second number is 0.
        /// </summary>
        public EDDMenuDataObject Offline_EventClassConfigurationPage_1460675987_1767103922_1 = new EDDMenuDataObject(Offline_EventClassConfigurationPage_1460675987_1767103922_1_Attrs);
        
        public EDDMenuDataObject Offline_DisplayPage1_1461476723_203433788_1 = new EDDMenuDataObject(Offline_DisplayPage1_1461476723_203433788_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTOutputOutput_1490216632_856299787_1 = new EDDMenuDataObject(Offline_HARTOutputOutput_1490216632_856299787_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagnosticsPage_1506925551_862378087_1 = new EDDMenuDataObject(Offline_DiagnosticsPage_1506925551_862378087_1_Attrs);
        
        public EDDMenuDataObject Offline_AdvancedSetupPage_1519792463_1645818079_1 = new EDDMenuDataObject(Offline_AdvancedSetupPage_1519792463_1645818079_1_Attrs);
        
        public EDDMenuDataObject Offline_Output_1527585532_2144664700_1 = new EDDMenuDataObject(Offline_Output_1527585532_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_AdvancedSetup_1645818079_1121424190_1 = new EDDMenuDataObject(Offline_AdvancedSetup_1645818079_1121424190_1_Attrs);
        
        public EDDMenuDataObject Offline_LowFlowCutOffSelection_1652693260_1121424190_1 = new EDDMenuDataObject(Offline_LowFlowCutOffSelection_1652693260_1121424190_1_Attrs);
        
        /// <summary>
        /// Another field with a zero second number. Three fields carry its first number,
        /// 1654082446, as their second: Offline_Operation_241654728_1654082446_1,
        /// Offline_Display_1153713834_1654082446_1 and
        /// Offline_DisplayOperationPage_169684237_1654082446_1.
        /// </summary>
        public EDDMenuDataObject Offline_DisplayOperation_1654082446_0_1 = new EDDMenuDataObject(Offline_DisplayOperation_1654082446_0_1_Attrs);
        
        public EDDMenuDataObject Offline_Totalizers_1656662337_1854475706_1 = new EDDMenuDataObject(Offline_Totalizers_1656662337_1854475706_1_Attrs);
        
        /// <summary>
        /// Display_1 and Display_2 differ in the digit inside the name and in their first numbers
        /// (559235389 and 1665710045). Both share 1202910706, the first number of
        /// Offline_DisplaySetup_1202910706_1645818079_1. Unlike the triples, the digit sits inside
        /// the name, and the trailing suffix is 1 for both.
        /// </summary>
        public EDDMenuDataObject Offline_Display_2_1665710045_1202910706_1 = new EDDMenuDataObject(Offline_Display_2_1665710045_1202910706_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInputConfigurationPage_1668385972_1209813798_1 = new EDDMenuDataObject(Offline_HARTInputConfigurationPage_1668385972_1209813798_1_Attrs);
        
        public EDDMenuDataObject Offline_SystemUnitsPage_1683801102_605470556_1 = new EDDMenuDataObject(Offline_SystemUnitsPage_1683801102_605470556_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInputInputPage_1690006560_1231377116_1 = new EDDMenuDataObject(Offline_HARTInputInputPage_1690006560_1231377116_1_Attrs);
        
        public EDDMenuDataObject Offline_DeviceInfoPage1_1692626498_1961183064_1 = new EDDMenuDataObject(Offline_DeviceInfoPage1_1692626498_1961183064_1_Attrs);
        
        /// <summary>
        /// One of two Offline_Record_ENPDeviceOrderCodeAPS fields. Both have the first number
        /// 896738495 and differ only in their second number: 1692626498 here and 1976468916 for the
        /// other. Each is placed right after the page field that starts with that number.
        /// </summary>
        public EDDMenuDataObject Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1 = new EDDMenuDataObject(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_Attrs);
        
        public EDDMenuDataObject Offline_EmptyPipeDetectionSelection_1706249590_563428578_1 = new EDDMenuDataObject(Offline_EmptyPipeDetectionSelection_1706249590_563428578_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessParametersPage_1708772557_1142674156_1 = new EDDMenuDataObject(Offline_ProcessParametersPage_1708772557_1142674156_1_Attrs);
        
        public EDDMenuDataObject Offline_CurrentOutputSelection_1722825862_1121424190_1 = new EDDMenuDataObject(Offline_CurrentOutputSelection_1722825862_1121424190_1_Attrs);
        
        public EDDMenuDataObject Offline_SystemUnitsExpertPage_1728118317_1012299316_1 = new EDDMenuDataObject(Offline_SystemUnitsExpertPage_1728118317_1012299316_1_Attrs);
        
        public EDDMenuDataObject Offline_ProcessValuesPage_1752801226_1135896965_1 = new EDDMenuDataObject(Offline_ProcessValuesPage_1752801226_1135896965_1_Attrs);
        
        /// <summary>
        /// The trailing digit lines up across three sets of burst fields: HARTBurstConfigX_n here,
        /// HARTBurstConfigXPage_..._n and Offline_Record_BurstMessage_..._n, and again in
        /// HARTBurstMessage_Menu_Instance_n. No statement in this part links objects that share a
        /// digit.
        /// </summary>
        public EDDMenuDataObject Offline_HARTBurstConfigX_1762106666_2118029393_1 = new EDDMenuDataObject(Offline_HARTBurstConfigX_1762106666_2118029393_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTBurstConfigX_1762106666_2118029393_2 = new EDDMenuDataObject(Offline_HARTBurstConfigX_1762106666_2118029393_2_Attrs);
        
        public EDDMenuDataObject Offline_HARTBurstConfigX_1762106666_2118029393_3 = new EDDMenuDataObject(Offline_HARTBurstConfigX_1762106666_2118029393_3_Attrs);
        
        public EDDMenuDataObject Offline_EventClassConfiguration_1767103922_414131171_1 = new EDDMenuDataObject(Offline_EventClassConfiguration_1767103922_414131171_1_Attrs);
        
        public EDDMenuDataObject Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1 = new EDDMenuDataObject(Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1_Attrs);
        
        public EDDMenuDataObject Offline_AdministrationPage_1804139763_121608337_1 = new EDDMenuDataObject(Offline_AdministrationPage_1804139763_121608337_1_Attrs);
        
        public EDDMenuDataObject Offline_Sensors_1828870972_2144664700_1 = new EDDMenuDataObject(Offline_Sensors_1828870972_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTInputSelectionPage_1847504969_1004902476_1 = new EDDMenuDataObject(Offline_HARTInputSelectionPage_1847504969_1004902476_1_Attrs);
        
        public EDDMenuDataObject Offline_ISMInfoPage_1858459153_978562732_1 = new EDDMenuDataObject(Offline_ISMInfoPage_1858459153_978562732_1_Attrs);
        
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1 = new EDDMenuDataObject(Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_Attrs);
        
        public EDDMenuDataObject Offline_OutputValuesExpertPage2_1898716992_1330342154_1 = new EDDMenuDataObject(Offline_OutputValuesExpertPage2_1898716992_1330342154_1_Attrs);
        
        public EDDMenuDataObject Offline_CoatingTestPointsPage_1903038356_235662438_1 = new EDDMenuDataObject(Offline_CoatingTestPointsPage_1903038356_235662438_1_Attrs);
        
        public EDDMenuDataObject Offline_Output2Page_1907335637_359665482_1 = new EDDMenuDataObject(Offline_Output2Page_1907335637_359665482_1_Attrs);
        
        public EDDMenuDataObject Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1 = new EDDMenuDataObject(Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_Attrs);
        
        public EDDMenuDataObject Offline_DisplayPage2_1946654580_203433788_1 = new EDDMenuDataObject(Offline_DisplayPage2_1946654580_203433788_1_Attrs);
        
        public EDDMenuDataObject Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1 = new EDDMenuDataObject(Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_Attrs);
        
        public EDDMenuDataObject Offline_DeviceInfo_1961183064_862378087_1 = new EDDMenuDataObject(Offline_DeviceInfo_1961183064_862378087_1_Attrs);
        
        public EDDMenuDataObject Offline_InventoryCounter_1963813280_882533553_1 = new EDDMenuDataObject(Offline_InventoryCounter_1963813280_882533553_1_Attrs);
        
        public EDDMenuDataObject Offline_DeviceInfoPage_1976468916_233893268_1 = new EDDMenuDataObject(Offline_DeviceInfoPage_1976468916_233893268_1_Attrs);
        
        public EDDMenuDataObject Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1 = new EDDMenuDataObject(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_Attrs);
        
        public EDDMenuDataObject Offline_Management_1978406533_1354255253_1 = new EDDMenuDataObject(Offline_Management_1978406533_1354255253_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1 = new EDDMenuDataObject(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2 = new EDDMenuDataObject(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2_Attrs);
        
        public EDDMenuDataObject Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3 = new EDDMenuDataObject(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3_Attrs);
        
        public EDDMenuDataObject Offline_OperationTotPage_2014832959_241654728_1 = new EDDMenuDataObject(Offline_OperationTotPage_2014832959_241654728_1_Attrs);
        
        public EDDMenuDataObject Offline_ExternalCompensation_2037851406_1828870972_1 = new EDDMenuDataObject(Offline_ExternalCompensation_2037851406_1828870972_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTConfigPage_2044245045_571315688_1 = new EDDMenuDataObject(Offline_HARTConfigPage_2044245045_571315688_1_Attrs);
        
        public EDDMenuDataObject Offline_DiagnosticsExpert_2062307054_2144664700_1 = new EDDMenuDataObject(Offline_DiagnosticsExpert_2062307054_2144664700_1_Attrs);
        
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1 = new EDDMenuDataObject(Offline_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_Attrs);
        
        public EDDMenuDataObject Offline_HARTBurstConfig_2118029393_856299787_1 = new EDDMenuDataObject(Offline_HARTBurstConfig_2118029393_856299787_1_Attrs);
        
        /// <summary>
        /// Last numbered field, with the largest first number, 2144664700, and a second number of
        /// 0. The fields declared after it do not follow the numbered ordering.
        /// </summary>
        public EDDMenuDataObject Offline_Expert_2144664700_0_1 = new EDDMenuDataObject(Offline_Expert_2144664700_0_1_Attrs);
        
        /// <summary>
        /// First of three EDDImageDataObject fields; every other field is an EDDMenuDataObject.
        /// Like the menus, it is built from its own attribute member once per container instance.
        /// </summary>
        public EDDImageDataObject Root_Image = new EDDImageDataObject(Root_Image_Attrs);
        
        /// <summary>
        /// The right image is declared before the left one, the reverse of the two header menus
        /// above. Both image names carry 2113184250, a number that starts no field in this list.
        /// </summary>
        public EDDImageDataObject AreaMenuImageRight_425078829_2113184250_1_Image = new EDDImageDataObject(AreaMenuImageRight_425078829_2113184250_1_Image_Attrs);
        
        /// <summary>
        /// Built independently of IdentificationAreaMenuImageLeft. No statement here assigns this
        /// image to that menu or reads either field from the other.
        /// </summary>
        public EDDImageDataObject AreaMenuImageLeft_1348997780_2113184250_1_Image = new EDDImageDataObject(AreaMenuImageLeft_1348997780_2113184250_1_Image_Attrs);
        
        /// <summary>
        /// The Download_ and Upload_ fields carry neither the Offline_ prefix nor numbers. They and
        /// the _Menu_Instance_ fields below are initialized after all the numbered menus and the
        /// three images.
        /// </summary>
        public EDDMenuDataObject Download_Root = new EDDMenuDataObject(Download_Root_Attrs);
        
        /// <summary>
        /// Restore and Clone are each built from their own attribute member. Neither initializer
        /// reads Download_Root, so reordering these three lines changes only their construction
        /// order.
        /// </summary>
        public EDDMenuDataObject Download_Dataset_Restore = new EDDMenuDataObject(Download_Dataset_Restore_Attrs);
        
        public EDDMenuDataObject Download_Dataset_Clone = new EDDMenuDataObject(Download_Dataset_Clone_Attrs);
        
        /// <summary>
        /// There is one Upload_ field, against three Download_ fields.
        /// </summary>
        public EDDMenuDataObject Upload_Root = new EDDMenuDataObject(Upload_Root_Attrs);

        /// <summary>
        /// The _Menu_Instance_ fields start here. Each name ends in an instance number, and only
        /// TotalInventoryCounter and HARTBurstMessage have instances beyond 1.
        /// </summary>
        public EDDMenuDataObject PulseFrequencyState_Menu_Instance_1 = new EDDMenuDataObject(PulseFrequencyState_Menu_Instance_1_Attrs);

        /// <summary>
        /// Three instances, matching in count the _1 to _3 TotalInventoryCounter triples among the
        /// Offline_ fields. As with those, each instance has its own attribute member and its own
        /// object.
        /// </summary>
        public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_1 = new EDDMenuDataObject(TotalInventoryCounter_Menu_Instance_1_Attrs);

        public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_2 = new EDDMenuDataObject(TotalInventoryCounter_Menu_Instance_2_Attrs);

        public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_3 = new EDDMenuDataObject(TotalInventoryCounter_Menu_Instance_3_Attrs);

        public EDDMenuDataObject HARTInput_Menu_Instance_1 = new EDDMenuDataObject(HARTInput_Menu_Instance_1_Attrs);

        /// <summary>
        /// Three instances, matching the three HARTBurstConfigX, HARTBurstConfigXPage and
        /// Record_BurstMessage sets above.
        /// </summary>
        public EDDMenuDataObject HARTBurstMessage_Menu_Instance_1 = new EDDMenuDataObject(HARTBurstMessage_Menu_Instance_1_Attrs);

        public EDDMenuDataObject HARTBurstMessage_Menu_Instance_2 = new EDDMenuDataObject(HARTBurstMessage_Menu_Instance_2_Attrs);

        public EDDMenuDataObject HARTBurstMessage_Menu_Instance_3 = new EDDMenuDataObject(HARTBurstMessage_Menu_Instance_3_Attrs);

        public EDDMenuDataObject CurrentOutput_Menu_Instance_1 = new EDDMenuDataObject(CurrentOutput_Menu_Instance_1_Attrs);

        public EDDMenuDataObject Supervision_Menu_Instance_1 = new EDDMenuDataObject(Supervision_Menu_Instance_1_Attrs);

        public EDDMenuDataObject Standard_Menu_Instance_1 = new EDDMenuDataObject(Standard_Menu_Instance_1_Attrs);

        public EDDMenuDataObject CDIEthernet_Menu_Instance_1 = new EDDMenuDataObject(CDIEthernet_Menu_Instance_1_Attrs);

        public EDDMenuDataObject HARTOutput_Menu_Instance_1 = new EDDMenuDataObject(HARTOutput_Menu_Instance_1_Attrs);

        public EDDMenuDataObject Device_Menu_Instance_1 = new EDDMenuDataObject(Device_Menu_Instance_1_Attrs);

        public EDDMenuDataObject Flow_Menu_Instance_1 = new EDDMenuDataObject(Flow_Menu_Instance_1_Attrs);

        public EDDMenuDataObject MIDSensor_Menu_Instance_1 = new EDDMenuDataObject(MIDSensor_Menu_Instance_1_Attrs);

        public EDDMenuDataObject Display_Menu_Instance_1 = new EDDMenuDataObject(Display_Menu_Instance_1_Attrs);

        /// <summary>
        /// The last initializer in this part, so when it runs every field above is already
        /// assigned. Field initializers in other parts of the class may run before or after this
        /// part, because C# leaves the order of partial declarations unspecified.
        /// </summary>
        public EDDMenuDataObject SystemUnit_Menu_Instance_1 = new EDDMenuDataObject(SystemUnit_Menu_Instance_1_Attrs);
    }
}
