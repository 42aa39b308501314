/*
 * Creates, for each DatasetMasterOfflineMenuContainer, a fixed set of EDD menu objects and three
 * EDD image objects, each kept in a public instance field of this partial class. Every field is
 * set by its own initializer. That initializer wraps the member named like the field plus _Attrs
 * in a new AttributesProvider and passes it to a new EDDMenuDataObject or EDDImageDataObject. All
 * initializers run when a container is constructed, in the order written within this file. None of
 * them reads another field, so the objects are built side by side, and these declarations link
 * none of them to another.
 */
using CoDiaDataTypes = global::CoDIA.BasicDataTypes;
                               
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectBase;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.LU;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.IOLink;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {

        #region menu and method field declaration

        /// <summary>
        /// OfflineIdentificationAreaMenu_Attrs, like every _Attrs name below, has to be a static
        /// member, because C# rejects a field initializer that reads an instance member (error
        /// CS0236). Every container therefore reads the same static source, while the provider and
        /// menu object built from it are new for each container. A field added to this list must
        /// follow the same rule or build its object in a constructor instead.
        /// </summary>
        public EDDMenuDataObject OfflineIdentificationAreaMenu = new EDDMenuDataObject(new AttributesProvider(OfflineIdentificationAreaMenu_Attrs));
        /// <summary>
        /// Each initializer evaluates two new expressions, so no two fields and no two containers
        /// ever hold the same AttributesProvider or menu object. Comparing the same field of two
        /// containers by reference is always false, even though both were built from one static
        /// _Attrs member.
        /// </summary>
        public EDDMenuDataObject OfflineIdentificationAreaParameters = new EDDMenuDataObject(new AttributesProvider(OfflineIdentificationAreaParameters_Attrs));
        /// <summary>
        /// IdentificationAreaMenuImageLeft and IdentificationAreaMenuImageRight are
        /// EDDMenuDataObject instances, not images. The EDDImageDataObject fields declared further
        /// down are constructed on their own, and nothing in these initializers passes an image
        /// object to either menu.
        /// </summary>
        public EDDMenuDataObject IdentificationAreaMenuImageLeft = new EDDMenuDataObject(new AttributesProvider(IdentificationAreaMenuImageLeft_Attrs));
        public EDDMenuDataObject IdentificationAreaMenuImageRight = new EDDMenuDataObject(new AttributesProvider(IdentificationAreaMenuImageRight_Attrs));
        /// <summary>
        /// Like every field here, it is public and not readonly, so any code holding the container
        /// may assign a different object to it at any time. That replaces only the reference in
        /// this field; code that copied the earlier reference keeps using the earlier object.
        /// </summary>
        public EDDMenuDataObject RootPageWithDeviceImage = new EDDMenuDataObject(new AttributesProvider(RootPageWithDeviceImage_Attrs));
        /// <summary>
        /// In C#, field initializers run before the HARTOfflineDeviceModelBase constructor is
        /// called. If that constructor, or a virtual member it calls and this class overrides,
        /// reads this or any other field in this file, it already finds a created object and not
        /// null.
        /// </summary>
        public EDDMenuDataObject OfflineDeviceMenu = new EDDMenuDataObject(new AttributesProvider(OfflineDeviceMenu_Attrs));

        #region submenu declarations

        /// <summary>
        /// The digit groups in each submenu name are plain parts of the identifier, and the
        /// compiler gives them no meaning. The _Attrs argument must repeat the field name exactly.
        /// A typo in the digits either fails to compile because no such member exists, or quietly
        /// binds to another field's attributes member if that name happens to exist.
        /// </summary>
        public EDDMenuDataObject Offline_ArbitraryUnitsPage_23068010_358753815_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ArbitraryUnitsPage_23068010_358753815_1_Attrs));
        public EDDMenuDataObject Offline_DisplayPage_35783678_1153713834_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplayPage_35783678_1153713834_1_Attrs));
        public EDDMenuDataObject Offline_MSPTestPointsPage_37763752_235662438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_MSPTestPointsPage_37763752_235662438_1_Attrs));
        public EDDMenuDataObject Offline_HARTDeviceInfoPage2_63136101_1961183064_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTDeviceInfoPage2_63136101_1961183064_1_Attrs));
        /// <summary>
        /// Nothing here is lazy. Every container allocates every one of these objects during
        /// construction, whether or not the menu is ever shown. Each added line costs two
        /// allocations per container, and the same again for each further container.
        /// </summary>
        public EDDMenuDataObject Offline_TotalizersExpert_82923521_470353988_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalizersExpert_82923521_470353988_1_Attrs));
        public EDDMenuDataObject Offline_AmpSettings_96644608_1594876506_1 = new EDDMenuDataObject(new AttributesProvider(Offline_AmpSettings_96644608_1594876506_1_Attrs));
        public EDDMenuDataObject Offline_PlantFormulaNames_103143768_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PlantFormulaNames_103143768_324958438_1_Attrs));
        public EDDMenuDataObject Offline_ExpertPage_112223848_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ExpertPage_112223848_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_HARTInfoPage_112462337_257645326_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInfoPage_112462337_257645326_1_Attrs));
        public EDDMenuDataObject Offline_TotalizersExpertPage_113843373_82923521_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalizersExpertPage_113843373_82923521_1_Attrs));
        /// <summary>
        /// Because the class is partial, each of these names must be unique across every
        /// declaration of the class. A second field with one of these names is a compile error, not
        /// a second menu.
        /// </summary>
        public EDDMenuDataObject Offline_Administration_121608337_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Administration_121608337_1645818079_1_Attrs));
        public EDDMenuDataObject Offline_CalibrationPage_122689261_588563044_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CalibrationPage_122689261_588563044_1_Attrs));
        public EDDMenuDataObject Offline_PlantFormulaValues_125914508_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PlantFormulaValues_125914508_324958438_1_Attrs));
        /// <summary>
        /// Several base names appear twice with different digit groups:
        /// Offline_ElectrodeCleaningCircuitry, Offline_PFSOutputSelection,
        /// Offline_CDIEthernetConfig, Offline_EmptyPipeDetectionSelection,
        /// Offline_LowFlowCutOffSelection, Offline_HeartbeatBaseSettingsExpert,
        /// Offline_ElectrodeCleaningCircuitryExpert and Offline_PlantFormulas. Each such pair is
        /// two unrelated objects with two separate attributes members. Code that picks one by its
        /// leading words can bind to the wrong one without any error.
        /// </summary>
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1_Attrs));
        public EDDMenuDataObject Offline_EmptyPipeDetection_154751816_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EmptyPipeDetection_154751816_1142674156_1_Attrs));
        public EDDMenuDataObject Offline_CoatingPropertiesPage_161936126_1635201968_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CoatingPropertiesPage_161936126_1635201968_1_Attrs));
        public EDDMenuDataObject Offline_DisplayOperationPage_169684237_1654082446_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplayOperationPage_169684237_1654082446_1_Attrs));
        public EDDMenuDataObject Offline_SpecialFormulas_173873252_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SpecialFormulas_173873252_324958438_1_Attrs));
        public EDDMenuDataObject Offline_SensorAdjustment_176192172_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SensorAdjustment_176192172_1645818079_1_Attrs));
        /// <summary>
        /// An initializer cannot use this, so no menu object here can be given a reference to the
        /// container, or to a sibling field, through its constructor. Any such wiring can only
        /// happen after these initializers have run, for example in a constructor body or a later
        /// method call.
        /// </summary>
        public EDDMenuDataObject Offline_DiagConfigSensorPage_179405395_672244097_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagConfigSensorPage_179405395_672244097_1_Attrs));
        public EDDMenuDataObject Offline_DisplayExpert_203433788_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplayExpert_203433788_1354255253_1_Attrs));
        public EDDMenuDataObject Offline_SimulationPage3_232086691_396879129_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SimulationPage3_232086691_396879129_1_Attrs));
        public EDDMenuDataObject Offline_DeviceInfoExpert_233893268_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DeviceInfoExpert_233893268_2062307054_1_Attrs));
        public EDDMenuDataObject Offline_EventHandlingPage_234410917_414131171_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EventHandlingPage_234410917_414131171_1_Attrs));
        public EDDMenuDataObject Offline_Operation_241654728_1654082446_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Operation_241654728_1654082446_1_Attrs));
        public EDDMenuDataObject Offline_HARTInfo_257645326_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInfo_257645326_856299787_1_Attrs));
        public EDDMenuDataObject Offline_InventoryCounterPage_310972542_1963813280_1 = new EDDMenuDataObject(new AttributesProvider(Offline_InventoryCounterPage_310972542_1963813280_1_Attrs));
        public EDDMenuDataObject Offline_PFSOutputSelection_312763988_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PFSOutputSelection_312763988_1121424190_1_Attrs));
        public EDDMenuDataObject Offline_PlantFormulas_324958438_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PlantFormulas_324958438_1354255253_1_Attrs));
        public EDDMenuDataObject Offline_SimulationPage2_343566690_396879129_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SimulationPage2_343566690_396879129_1_Attrs));
        public EDDMenuDataObject Offline_DiagConfigConfigPage_343683031_672244097_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagConfigConfigPage_343683031_672244097_1_Attrs));
        /// <summary>
        /// Deleting a field breaks every reference to it at compile time but leaves its _Attrs
        /// member declared. To drop a menu completely, the field and its attributes member have to
        /// be removed together.
        /// </summary>
        public EDDMenuDataObject Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs));
        public EDDMenuDataObject Offline_ArbitraryUnits_358753815_1012299316_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ArbitraryUnits_358753815_1012299316_1_Attrs));
        public EDDMenuDataObject Offline_OutputValues_359665482_1854475706_1 = new EDDMenuDataObject(new AttributesProvider(Offline_OutputValues_359665482_1854475706_1_Attrs));
        public EDDMenuDataObject Offline_EmptyPipeDetPage_373016845_154751816_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EmptyPipeDetPage_373016845_154751816_1_Attrs));
        public EDDMenuDataObject Offline_CurrentOutputXSelection_399067624_1722825862_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CurrentOutputXSelection_399067624_1722825862_1_Attrs));
        public EDDMenuDataObject Offline_CDIEthernetConfig_399072945_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CDIEthernetConfig_399072945_1342548974_1_Attrs));
        public EDDMenuDataObject Offline_EventHandling_414131171_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EventHandling_414131171_1354255253_1_Attrs));
        public EDDMenuDataObject Offline_LowFlowCutoffPage_437986299_956782817_1 = new EDDMenuDataObject(new AttributesProvider(Offline_LowFlowCutoffPage_437986299_956782817_1_Attrs));
        public EDDMenuDataObject Offline_SimulationPage1_455046690_396879129_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SimulationPage1_455046690_396879129_1_Attrs));
        public EDDMenuDataObject Offline_PlantFormulas_474537245_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PlantFormulas_474537245_324958438_1_Attrs));
        public EDDMenuDataObject Offline_PFSOutputPageExpert_476010285_1292735780_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PFSOutputPageExpert_476010285_1292735780_1_Attrs));
        public EDDMenuDataObject Offline_PFSOutputSelection_479315506_312763988_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PFSOutputSelection_479315506_312763988_1_Attrs));
        public EDDMenuDataObject Offline_Display_1_559235389_1202910706_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Display_1_559235389_1202910706_1_Attrs));
        public EDDMenuDataObject Offline_HARTOutputOutputPage_563333717_1490216632_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTOutputOutputPage_563333717_1490216632_1_Attrs));
        public EDDMenuDataObject Offline_EmptyPipeDetectionSelection_563428578_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EmptyPipeDetectionSelection_563428578_1121424190_1_Attrs));
        public EDDMenuDataObject Offline_HARTConfig_571315688_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTConfig_571315688_856299787_1_Attrs));
        public EDDMenuDataObject Offline_Calibration_588563044_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Calibration_588563044_1828870972_1_Attrs));
        public EDDMenuDataObject Offline_SensorAdjustmentExpertPage_593382011_732696324_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SensorAdjustmentExpertPage_593382011_732696324_1_Attrs));
        public EDDMenuDataObject Offline_SystemUnits_605470556_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SystemUnits_605470556_1645818079_1_Attrs));
        public EDDMenuDataObject Offline_SensPropertiesPage_609670868_1635201968_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SensPropertiesPage_609670868_1635201968_1_Attrs));
        /// <summary>
        /// If an _Attrs member is a property rather than a field, its getter runs once for each
        /// initializer that names it, in every container built. If it is a field, the same stored
        /// value is read each time.
        /// </summary>
        public EDDMenuDataObject Offline_DiagnosticConfig_672244097_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagnosticConfig_672244097_1342548974_1_Attrs));
        public EDDMenuDataObject Offline_CommonPFSPageExpert_681381843_1292735780_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CommonPFSPageExpert_681381843_1292735780_1_Attrs));
        public EDDMenuDataObject Offline_MessageFormulas_691475899_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_MessageFormulas_691475899_324958438_1_Attrs));
        public EDDMenuDataObject Offline_ManagementPage_693853669_1978406533_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ManagementPage_693853669_1978406533_1_Attrs));
        /// <summary>
        /// The three Offline_TotalInventoryCounterPage fields ending in _1, _2 and _3 are three
        /// independent objects, each built from its own _Attrs member. Nothing here keeps them in
        /// step, so a change meant for all three has to be made in each of the three attributes
        /// members. The same holds for every other _1/_2/_3 group in this file.
        /// </summary>
        public EDDMenuDataObject Offline_TotalInventoryCounterPage_697036366_902103066_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterPage_697036366_902103066_1_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterPage_697036366_902103066_2 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterPage_697036366_902103066_2_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterPage_697036366_902103066_3 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterPage_697036366_902103066_3_Attrs));
        public EDDMenuDataObject Offline_CalibrationHistoryPage_702886861_690891200_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CalibrationHistoryPage_702886861_690891200_1_Attrs));
        public EDDMenuDataObject Offline_CurrentOutXExpert_712628691_1527585532_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CurrentOutXExpert_712628691_1527585532_1_Attrs));
        public EDDMenuDataObject Offline_SensorAdjustmentExpert_732696324_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SensorAdjustmentExpert_732696324_1828870972_1_Attrs));
        public EDDMenuDataObject Offline_SensorAdjustmentPage_753900842_176192172_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SensorAdjustmentPage_753900842_176192172_1_Attrs));
        public EDDMenuDataObject Offline_DiagnosticsExpertPage_775692139_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagnosticsExpertPage_775692139_2062307054_1_Attrs));
        public EDDMenuDataObject Offline_CDIEthernetConfig_816274758_399072945_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CDIEthernetConfig_816274758_399072945_1_Attrs));
        public EDDMenuDataObject Offline_HARTOutput_856299787_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTOutput_856299787_1342548974_1_Attrs));
        public EDDMenuDataObject Offline_Diagnostics_862378087_0_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Diagnostics_862378087_0_1_Attrs));
        public EDDMenuDataObject Offline_Application_882533553_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Application_882533553_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounter_902103066_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounter_902103066_1645818079_1_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounter_902103066_1645818079_2 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounter_902103066_1645818079_2_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounter_902103066_1645818079_3 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounter_902103066_1645818079_3_Attrs));
        /// <summary>
        /// The Offline_HARTBurstConfigXPage and Offline_Record_BurstMessage fields alternate
        /// through three copies, each with its own attributes member. The alternation only fixes
        /// the order in which these six initializers run. Since none reads another, reordering
        /// these lines changes no resulting object.
        /// </summary>
        public EDDMenuDataObject Offline_HARTBurstConfigXPage_937555571_1762106666_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfigXPage_937555571_1762106666_1_Attrs));
        public EDDMenuDataObject Offline_Record_BurstMessage_422542104_937555571_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Record_BurstMessage_422542104_937555571_1_Attrs));
        public EDDMenuDataObject Offline_HARTBurstConfigXPage_937555571_1762106666_2 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfigXPage_937555571_1762106666_2_Attrs));
        public EDDMenuDataObject Offline_Record_BurstMessage_422542104_937555571_2 = new EDDMenuDataObject(new AttributesProvider(Offline_Record_BurstMessage_422542104_937555571_2_Attrs));
        public EDDMenuDataObject Offline_HARTBurstConfigXPage_937555571_1762106666_3 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfigXPage_937555571_1762106666_3_Attrs));
        public EDDMenuDataObject Offline_Record_BurstMessage_422542104_937555571_3 = new EDDMenuDataObject(new AttributesProvider(Offline_Record_BurstMessage_422542104_937555571_3_Attrs));
        public EDDMenuDataObject Offline_LowFlowCutoff_956782817_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Offline_LowFlowCutoff_956782817_1142674156_1_Attrs));
        public EDDMenuDataObject Offline_ProcessVariablesAdjustment_995442909_732696324_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessVariablesAdjustment_995442909_732696324_1_Attrs));
        public EDDMenuDataObject Offline_HARTInputSelection_1004902476_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInputSelection_1004902476_1121424190_1_Attrs));
        public EDDMenuDataObject Offline_ProcessAdjustmentPage_1005184094_995442909_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessAdjustmentPage_1005184094_995442909_1_Attrs));
        public EDDMenuDataObject Offline_SystemUnitsExpert_1012299316_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SystemUnitsExpert_1012299316_1828870972_1_Attrs));
        public EDDMenuDataObject Offline_ExternalCompensationPage_1016403727_2037851406_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ExternalCompensationPage_1016403727_2037851406_1_Attrs));
        public EDDMenuDataObject Offline_SetupPage_1072054479_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SetupPage_1072054479_1121424190_1_Attrs));
        /// <summary>
        /// Each initializer creates the provider before the data object, so if the
        /// AttributesProvider constructor throws, that line's data object is never built. Any
        /// exception here escapes the container's construction and no container is returned. The
        /// objects already created for earlier fields are dropped along with it.
        /// </summary>
        public EDDMenuDataObject Offline_Setup_1121424190_0_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Setup_1121424190_0_1_Attrs));
        public EDDMenuDataObject Offline_LowFlowCutOffSelection_1121630497_1652693260_1 = new EDDMenuDataObject(new AttributesProvider(Offline_LowFlowCutOffSelection_1121630497_1652693260_1_Attrs));
        public EDDMenuDataObject Offline_ProcessValues_1135896965_1854475706_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessValues_1135896965_1854475706_1_Attrs));
        public EDDMenuDataObject Offline_ProcessParameters_1142674156_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessParameters_1142674156_1828870972_1_Attrs));
        public EDDMenuDataObject Offline_Display_1153713834_1654082446_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Display_1153713834_1654082446_1_Attrs));
        public EDDMenuDataObject Offline_MessageNumbers_1157377631_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_MessageNumbers_1157377631_324958438_1_Attrs));
        public EDDMenuDataObject Offline_ProcessValuesExpertPage_1183723861_1404910661_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessValuesExpertPage_1183723861_1404910661_1_Attrs));
        public EDDMenuDataObject Offline_HARTInput_1187103560_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInput_1187103560_1342548974_1_Attrs));
        public EDDMenuDataObject Offline_Output1Page_1192274389_359665482_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Output1Page_1192274389_359665482_1_Attrs));
        /// <summary>
        /// When a line is copied to add a menu, both the field name and the _Attrs argument must be
        /// changed. If only the field name changes, the new field still compiles and is built from
        /// the original field's attributes member. The result is two separate objects with one
        /// attributes source.
        /// </summary>
        public EDDMenuDataObject Offline_DisplaySetup_1202910706_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplaySetup_1202910706_1645818079_1_Attrs));
        public EDDMenuDataObject Offline_HARTInputConfiguration_1209813798_1187103560_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInputConfiguration_1209813798_1187103560_1_Attrs));
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_Attrs));
        public EDDMenuDataObject Offline_HARTInputInput_1231377116_1187103560_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInputInput_1231377116_1187103560_1_Attrs));
        public EDDMenuDataObject Offline_AdditionalPFSPageExpert_1289188113_1292735780_1 = new EDDMenuDataObject(new AttributesProvider(Offline_AdditionalPFSPageExpert_1289188113_1292735780_1_Attrs));
        public EDDMenuDataObject Offline_PulseFreqStatOutExpert_1292735780_1527585532_1 = new EDDMenuDataObject(new AttributesProvider(Offline_PulseFreqStatOutExpert_1292735780_1527585532_1_Attrs));
        public EDDMenuDataObject Offline_TotalizerPage_1307359205_1656662337_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalizerPage_1307359205_1656662337_1_Attrs));
        public EDDMenuDataObject Offline_OutputValuesExpert_1330342154_470353988_1 = new EDDMenuDataObject(new AttributesProvider(Offline_OutputValuesExpert_1330342154_470353988_1_Attrs));
        public EDDMenuDataObject Offline_Communication_1342548974_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Communication_1342548974_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_System_1354255253_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_System_1354255253_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_AmpSettingsPage_1366316138_96644608_1 = new EDDMenuDataObject(new AttributesProvider(Offline_AmpSettingsPage_1366316138_96644608_1_Attrs));
        /// <summary>
        /// Code that enumerates these fields through reflection cannot rely on declaration order,
        /// because Type.GetFields does not return fields in any guaranteed order.
        /// </summary>
        public EDDMenuDataObject Offline_TotalInventoryCounterExpert_1403155563_882533553_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterExpert_1403155563_882533553_1_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterExpert_1403155563_882533553_2 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterExpert_1403155563_882533553_2_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterExpert_1403155563_882533553_3 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterExpert_1403155563_882533553_3_Attrs));
        public EDDMenuDataObject Offline_ProcessValuesExpert_1404910661_470353988_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessValuesExpert_1404910661_470353988_1_Attrs));
        public EDDMenuDataObject Offline_CDIDeviceInfoPage_1438133376_1961183064_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CDIDeviceInfoPage_1438133376_1961183064_1_Attrs));
        public EDDMenuDataObject Offline_DiagConfigProcessPage_1440788645_672244097_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagConfigProcessPage_1440788645_672244097_1_Attrs));
        public EDDMenuDataObject Offline_OutputValuesExpertPage1_1456564543_1330342154_1 = new EDDMenuDataObject(new AttributesProvider(Offline_OutputValuesExpertPage1_1456564543_1330342154_1_Attrs));
        public EDDMenuDataObject Offline_EventClassConfigurationPage_1460675987_1767103922_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EventClassConfigurationPage_1460675987_1767103922_1_Attrs));
        public EDDMenuDataObject Offline_DisplayPage1_1461476723_203433788_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplayPage1_1461476723_203433788_1_Attrs));
        public EDDMenuDataObject Offline_HARTOutputOutput_1490216632_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTOutputOutput_1490216632_856299787_1_Attrs));
        public EDDMenuDataObject Offline_DiagnosticsPage_1506925551_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagnosticsPage_1506925551_862378087_1_Attrs));
        /// <summary>
        /// If HARTOfflineDeviceModelBase declares an accessible member with one of these names, the
        /// field here hides it and the compiler warns with CS0108. Code typed against the base
        /// class would still reach the base member, not this field.
        /// </summary>
        public EDDMenuDataObject Offline_AdvancedSetupPage_1519792463_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Offline_AdvancedSetupPage_1519792463_1645818079_1_Attrs));
        public EDDMenuDataObject Offline_Output_1527585532_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Output_1527585532_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_AdvancedSetup_1645818079_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_AdvancedSetup_1645818079_1121424190_1_Attrs));
        public EDDMenuDataObject Offline_LowFlowCutOffSelection_1652693260_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_LowFlowCutOffSelection_1652693260_1121424190_1_Attrs));
        /// <summary>
        /// If the _Attrs members are static fields whose initialization throws, the runtime wraps
        /// that in a TypeInitializationException for the type declaring them. The first container
        /// construction that reads them then fails, and later attempts in the same application
        /// domain fail the same way.
        /// </summary>
        public EDDMenuDataObject Offline_DisplayOperation_1654082446_0_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplayOperation_1654082446_0_1_Attrs));
        public EDDMenuDataObject Offline_Totalizers_1656662337_1854475706_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Totalizers_1656662337_1854475706_1_Attrs));
        public EDDMenuDataObject Offline_Display_2_1665710045_1202910706_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Display_2_1665710045_1202910706_1_Attrs));
        public EDDMenuDataObject Offline_HARTInputConfigurationPage_1668385972_1209813798_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInputConfigurationPage_1668385972_1209813798_1_Attrs));
        public EDDMenuDataObject Offline_SystemUnitsPage_1683801102_605470556_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SystemUnitsPage_1683801102_605470556_1_Attrs));
        public EDDMenuDataObject Offline_HARTInputInputPage_1690006560_1231377116_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInputInputPage_1690006560_1231377116_1_Attrs));
        public EDDMenuDataObject Offline_DeviceInfoPage1_1692626498_1961183064_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DeviceInfoPage1_1692626498_1961183064_1_Attrs));
        /// <summary>
        /// Offline_Record_ENPDeviceOrderCodeAPS is declared twice, here and further down, differing
        /// only in the second digit group. They are separate menu objects with separate attributes
        /// members, so a change meant for both must be made to each.
        /// </summary>
        public EDDMenuDataObject Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_Attrs));
        public EDDMenuDataObject Offline_EmptyPipeDetectionSelection_1706249590_563428578_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EmptyPipeDetectionSelection_1706249590_563428578_1_Attrs));
        public EDDMenuDataObject Offline_ProcessParametersPage_1708772557_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessParametersPage_1708772557_1142674156_1_Attrs));
        public EDDMenuDataObject Offline_CurrentOutputSelection_1722825862_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CurrentOutputSelection_1722825862_1121424190_1_Attrs));
        public EDDMenuDataObject Offline_SystemUnitsExpertPage_1728118317_1012299316_1 = new EDDMenuDataObject(new AttributesProvider(Offline_SystemUnitsExpertPage_1728118317_1012299316_1_Attrs));
        public EDDMenuDataObject Offline_ProcessValuesPage_1752801226_1135896965_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ProcessValuesPage_1752801226_1135896965_1_Attrs));
        public EDDMenuDataObject Offline_HARTBurstConfigX_1762106666_2118029393_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfigX_1762106666_2118029393_1_Attrs));
        public EDDMenuDataObject Offline_HARTBurstConfigX_1762106666_2118029393_2 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfigX_1762106666_2118029393_2_Attrs));
        /// <summary>
        /// These three Offline_HARTBurstConfigX fields and the three HARTBurstMessage_Menu_Instance
        /// fields below are six distinct objects. Their matching suffixes _1, _2 and _3 create no
        /// connection between them in this code.
        /// </summary>
        public EDDMenuDataObject Offline_HARTBurstConfigX_1762106666_2118029393_3 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfigX_1762106666_2118029393_3_Attrs));
        public EDDMenuDataObject Offline_EventClassConfiguration_1767103922_414131171_1 = new EDDMenuDataObject(new AttributesProvider(Offline_EventClassConfiguration_1767103922_414131171_1_Attrs));
        public EDDMenuDataObject Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1_Attrs));
        public EDDMenuDataObject Offline_AdministrationPage_1804139763_121608337_1 = new EDDMenuDataObject(new AttributesProvider(Offline_AdministrationPage_1804139763_121608337_1_Attrs));
        /// <summary>
        /// Two containers constructed at the same time on different threads each build their own
        /// full set of objects. The only things both read are the static _Attrs members.
        /// </summary>
        public EDDMenuDataObject Offline_Sensors_1828870972_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Sensors_1828870972_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_HARTInputSelectionPage_1847504969_1004902476_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTInputSelectionPage_1847504969_1004902476_1_Attrs));
        public EDDMenuDataObject Offline_ISMInfoPage_1858459153_978562732_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ISMInfoPage_1858459153_978562732_1_Attrs));
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_Attrs));
        public EDDMenuDataObject Offline_OutputValuesExpertPage2_1898716992_1330342154_1 = new EDDMenuDataObject(new AttributesProvider(Offline_OutputValuesExpertPage2_1898716992_1330342154_1_Attrs));
        public EDDMenuDataObject Offline_CoatingTestPointsPage_1903038356_235662438_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CoatingTestPointsPage_1903038356_235662438_1_Attrs));
        public EDDMenuDataObject Offline_Output2Page_1907335637_359665482_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Output2Page_1907335637_359665482_1_Attrs));
        public EDDMenuDataObject Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_Attrs));
        public EDDMenuDataObject Offline_DisplayPage2_1946654580_203433788_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DisplayPage2_1946654580_203433788_1_Attrs));
        public EDDMenuDataObject Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1 = new EDDMenuDataObject(new AttributesProvider(Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_Attrs));
        /// <summary>
        /// A new expression never yields null, so after construction every field in this file is
        /// non-null until some code assigns null or another object to it.
        /// </summary>
        public EDDMenuDataObject Offline_DeviceInfo_1961183064_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DeviceInfo_1961183064_862378087_1_Attrs));
        public EDDMenuDataObject Offline_InventoryCounter_1963813280_882533553_1 = new EDDMenuDataObject(new AttributesProvider(Offline_InventoryCounter_1963813280_882533553_1_Attrs));
        public EDDMenuDataObject Offline_DeviceInfoPage_1976468916_233893268_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DeviceInfoPage_1976468916_233893268_1_Attrs));
        public EDDMenuDataObject Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_Attrs));
        public EDDMenuDataObject Offline_Management_1978406533_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Management_1978406533_1354255253_1_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2_Attrs));
        public EDDMenuDataObject Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3 = new EDDMenuDataObject(new AttributesProvider(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3_Attrs));
        public EDDMenuDataObject Offline_OperationTotPage_2014832959_241654728_1 = new EDDMenuDataObject(new AttributesProvider(Offline_OperationTotPage_2014832959_241654728_1_Attrs));
        public EDDMenuDataObject Offline_ExternalCompensation_2037851406_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ExternalCompensation_2037851406_1828870972_1_Attrs));
        public EDDMenuDataObject Offline_HARTConfigPage_2044245045_571315688_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTConfigPage_2044245045_571315688_1_Attrs));
        public EDDMenuDataObject Offline_DiagnosticsExpert_2062307054_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Offline_DiagnosticsExpert_2062307054_2144664700_1_Attrs));
        public EDDMenuDataObject Offline_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Offline_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_Attrs));
        public EDDMenuDataObject Offline_HARTBurstConfig_2118029393_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Offline_HARTBurstConfig_2118029393_856299787_1_Attrs));
        /// <summary>
        /// The declared type of this and the other menu fields is EDDMenuDataObject. Later
        /// assignments may store that type or any type derived from it, and readers of the field
        /// see it only as EDDMenuDataObject.
        /// </summary>
        public EDDMenuDataObject Offline_Expert_2144664700_0_1 = new EDDMenuDataObject(new AttributesProvider(Offline_Expert_2144664700_0_1_Attrs));
        #endregion

        #region image declarations

        /// <summary>
        /// Image fields use the same AttributesProvider wrapping as menus, and the kind of object
        /// produced is decided only by the constructor named. Turning one of these into a menu
        /// means changing both the field type and the new expression; the _Attrs argument alone
        /// does not decide it.
        /// </summary>
        public EDDImageDataObject Root_Image = new EDDImageDataObject(new AttributesProvider(Root_Image_Attrs));
        public EDDImageDataObject AreaMenuImageRight_425078829_2113184250_1_Image = new EDDImageDataObject(new AttributesProvider(AreaMenuImageRight_425078829_2113184250_1_Image_Attrs));
        public EDDImageDataObject AreaMenuImageLeft_1348997780_2113184250_1_Image = new EDDImageDataObject(new AttributesProvider(AreaMenuImageLeft_1348997780_2113184250_1_Image_Attrs));



        #endregion

        #region 'nested row method' declarations

        #region nested row method Download_Root

        /// <summary>
        /// The #region lines are for editor folding only and vanish at compile time. Nesting
        /// Download_Dataset_Restore and Download_Dataset_Clone inside this field's region makes
        /// them neither children nor members of Download_Root in the compiled class.
        /// </summary>
        public EDDMenuDataObject Download_Root = new EDDMenuDataObject(new AttributesProvider(Download_Root_Attrs));

        #region submenu declarations

        public EDDMenuDataObject Download_Dataset_Restore = new EDDMenuDataObject(new AttributesProvider(Download_Dataset_Restore_Attrs));
        public EDDMenuDataObject Download_Dataset_Clone = new EDDMenuDataObject(new AttributesProvider(Download_Dataset_Clone_Attrs));
        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method Upload_Root

        /// <summary>
        /// Fields under the 'nested row method' regions are declared and initialized exactly like
        /// the Offline_ menus above. The region label changes nothing about when or how they are
        /// created.
        /// </summary>
        public EDDMenuDataObject Upload_Root = new EDDMenuDataObject(new AttributesProvider(Upload_Root_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method PulseFrequencyState_Menu_Instance_1

        public EDDMenuDataObject PulseFrequencyState_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(PulseFrequencyState_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method TotalInventoryCounter_Menu_Instance_1

        /// <summary>
        /// TotalInventoryCounter_Menu_Instance_1 to _3 are separate from the
        /// Offline_TotalInventoryCounter, Offline_TotalInventoryCounterPage,
        /// Offline_TotalInventoryCounterExpert and Offline_TotalInventoryCounterExpertPage triplets
        /// above. The shared words and suffixes create no link in code, so each of these fifteen
        /// objects is configured only through its own attributes member.
        /// </summary>
        public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(TotalInventoryCounter_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method TotalInventoryCounter_Menu_Instance_2

        public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_2 = new EDDMenuDataObject(new AttributesProvider(TotalInventoryCounter_Menu_Instance_2_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method TotalInventoryCounter_Menu_Instance_3

        public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_3 = new EDDMenuDataObject(new AttributesProvider(TotalInventoryCounter_Menu_Instance_3_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method HARTInput_Menu_Instance_1

        public EDDMenuDataObject HARTInput_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(HARTInput_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method HARTBurstMessage_Menu_Instance_1

        public EDDMenuDataObject HARTBurstMessage_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(HARTBurstMessage_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method HARTBurstMessage_Menu_Instance_2

        public EDDMenuDataObject HARTBurstMessage_Menu_Instance_2 = new EDDMenuDataObject(new AttributesProvider(HARTBurstMessage_Menu_Instance_2_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method HARTBurstMessage_Menu_Instance_3

        public EDDMenuDataObject HARTBurstMessage_Menu_Instance_3 = new EDDMenuDataObject(new AttributesProvider(HARTBurstMessage_Menu_Instance_3_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method CurrentOutput_Menu_Instance_1

        /// <summary>
        /// Only one CurrentOutput_Menu_Instance field is declared, unlike the three-member groups
        /// above. A second one would need its own field and its own _Attrs member, because these
        /// declarations do not produce instances from a count.
        /// </summary>
        public EDDMenuDataObject CurrentOutput_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(CurrentOutput_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method Supervision_Menu_Instance_1

        /// <summary>
        /// These objects stay reachable for as long as the container does, since its fields hold
        /// the only references these declarations create.
        /// </summary>
        public EDDMenuDataObject Supervision_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Supervision_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method Standard_Menu_Instance_1

        public EDDMenuDataObject Standard_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Standard_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method CDIEthernet_Menu_Instance_1

        public EDDMenuDataObject CDIEthernet_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(CDIEthernet_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method HARTOutput_Menu_Instance_1

        /// <summary>
        /// Reading a field never creates a menu object. It returns the one built during
        /// construction, or whatever was assigned later, so repeated reads see the same instance.
        /// </summary>
        public EDDMenuDataObject HARTOutput_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(HARTOutput_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method Device_Menu_Instance_1

        /// <summary>
        /// Device_Menu_Instance_1, OfflineDeviceMenu and RootPageWithDeviceImage are three distinct
        /// objects built from three different attributes members, despite their similar names.
        /// </summary>
        public EDDMenuDataObject Device_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Device_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method Flow_Menu_Instance_1

        public EDDMenuDataObject Flow_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Flow_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method MIDSensor_Menu_Instance_1

        public EDDMenuDataObject MIDSensor_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(MIDSensor_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method Display_Menu_Instance_1

        /// <summary>
        /// The _1 in Offline_Display_1_559235389_1202910706_1 is part of that field's name, while
        /// here Instance_1 ends the name. Display_Menu_Instance_1, Offline_Display_1 and
        /// Offline_Display_2 are separate objects as far as this code goes.
        /// </summary>
        public EDDMenuDataObject Display_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Display_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #region nested row method SystemUnit_Menu_Instance_1

        /// <summary>
        /// SystemUnit_Menu_Instance_1 is the last initializer in this file, so by the time it runs
        /// every other field of this file is set. C# leaves unspecified the order between field
        /// initializers written in different partial declarations of a class, so fields declared
        /// elsewhere in the class may be set before or after these.
        /// </summary>
        public EDDMenuDataObject SystemUnit_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(SystemUnit_Menu_Instance_1_Attrs));

        #region submenu declarations

        #endregion

        #region image declarations


        #endregion

        #endregion

        #endregion

        #endregion



    }
}
