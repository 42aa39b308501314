/*
 * Builds, for each container instance, one object per menu and image of a HART online session and
 * holds them as public fields of a class derived from HARTOnlineSessionBase. Every field follows
 * one pattern: a new AttributesProvider is built around the member named like the field plus
 * _Attrs, and that provider goes to a new EDDMenuDataObject or EDDImageDataObject. All of this
 * runs in field initializers, which C# executes top to bottom before the base constructor, so the
 * empty constructor adds nothing. No field reads another, and no line here links a menu to another
 * menu or to an image.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectBase;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
	{
		/// <summary>
		/// Worked trace for one entry: the initializer reads FMCS_Ok_DiagnosticImage_Attrs, builds
		/// a new AttributesProvider around it, and hands that provider to a new EDDImageDataObject
		/// stored in FMCS_Ok_DiagnosticImage. Each _Attrs member must be static or constant,
		/// because an instance field initializer cannot refer to the object under construction. A
		/// misspelled or absent one is a compile error.
		/// </summary>
		public EDDImageDataObject FMCS_Ok_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(FMCS_Ok_DiagnosticImage_Attrs));
		/// <summary>
		/// Each initializer creates its own AttributesProvider with new, so no two fields in this
		/// class ever hold the same provider instance. Each field also names a different _Attrs
		/// member, because the member name is the field name plus a fixed suffix and C# field names
		/// must be unique.
		/// </summary>
		public EDDImageDataObject FMCS_Failure_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(FMCS_Failure_DiagnosticImage_Attrs));
		public EDDImageDataObject FMCS_Maintenance_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(FMCS_Maintenance_DiagnosticImage_Attrs));
		/// <summary>
		/// The FMCS images differ only in the word between the prefix and the DiagnosticImage
		/// suffix. A new category needs a new field and a matching _Attrs member with the same
		/// stem, because the initializer finds its attributes by that name alone.
		/// </summary>
		public EDDImageDataObject FMCS_Check_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(FMCS_Check_DiagnosticImage_Attrs));
		/// <summary>
		/// This name spells the category as Out_Of_Specification, while the matching content menu
		/// below spells it OutOfSpec. A text search for one form will not find the other, so check
		/// both spellings when renaming or removing the category.
		/// </summary>
		public EDDImageDataObject FMCS_Out_Of_Specification_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(FMCS_Out_Of_Specification_DiagnosticImage_Attrs));
		/// <summary>
		/// NotCategorized is the sixth FMCS image. Its stem matches one of the
		/// Root_DiagnosticPageContent_ menus, but that pairing lives only in the names; nothing in
		/// this class passes one object to the other.
		/// </summary>
		public EDDImageDataObject FMCS_NotCategorized_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(FMCS_NotCategorized_DiagnosticImage_Attrs));
		/// <summary>
		/// Last of the seven image objects at the top of the class. Three more image objects appear
		/// after the numbered menu run, so a search for every image field has to look in both
		/// places.
		/// </summary>
		public EDDImageDataObject NE107_header_DiagnosticImage = new EDDImageDataObject(new AttributesProvider(NE107_header_DiagnosticImage_Attrs));
		/// <summary>
		/// From here on every field through the Online_Expert entry is an EDDMenuDataObject, 230 in
		/// a row, each built the same way as the images above but with the menu type. The type of a
		/// field decides which constructor receives its provider, so moving a name between the
		/// image and menu lists also changes what kind of object it becomes.
		/// </summary>
		public EDDMenuDataObject Root_DiagnosticPage = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPage_Attrs));
		/// <summary>
		/// The five Root_DiagnosticPageContent_ menus use stems that echo five of the FMCS images.
		/// Each object is still built only from its own attributes member, so renaming an image
		/// does not rename or affect its look-alike menu.
		/// </summary>
		public EDDMenuDataObject Root_DiagnosticPageContent_Failure = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPageContent_Failure_Attrs));
		public EDDMenuDataObject Root_DiagnosticPageContent_Maintenance = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPageContent_Maintenance_Attrs));
		public EDDMenuDataObject Root_DiagnosticPageContent_Check = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPageContent_Check_Attrs));
		/// <summary>
		/// OutOfSpec is the short spelling of the stem the image above writes as
		/// Out_Of_Specification; keep both spellings in mind when searching.
		/// </summary>
		public EDDMenuDataObject Root_DiagnosticPageContent_OutOfSpec = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPageContent_OutOfSpec_Attrs));
		public EDDMenuDataObject Root_DiagnosticPageContent_NotCategorized = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPageContent_NotCategorized_Attrs));
		/// <summary>
		/// Unlike the five content menus above, this one has no Content segment and ends with Ok,
		/// matching FMCS_Ok_DiagnosticImage. Code that builds one of these names from a category
		/// word would not produce this one by the same rule.
		/// </summary>
		public EDDMenuDataObject Root_DiagnosticPageOk = new EDDMenuDataObject(new AttributesProvider(Root_DiagnosticPageOk_Attrs));
		/// <summary>
		/// The two OnlineIdentificationArea menus are plain fields with no numeric suffix, like the
		/// diagnostic pages above them. Their order here only fixes when they are created, and no
		/// initializer depends on that order.
		/// </summary>
		public EDDMenuDataObject OnlineIdentificationAreaMenu = new EDDMenuDataObject(new AttributesProvider(OnlineIdentificationAreaMenu_Attrs));
		public EDDMenuDataObject OnlineIdentificationAreaParameters = new EDDMenuDataObject(new AttributesProvider(OnlineIdentificationAreaParameters_Attrs));
		/// <summary>
		/// IdentificationAreaMenuImageLeft and IdentificationAreaMenuImageRight are menu objects
		/// despite the Image in their names. The image objects with similar names,
		/// AreaMenuImageLeft and AreaMenuImageRight, are declared further down as
		/// EDDImageDataObject with their own attribute members.
		/// </summary>
		public EDDMenuDataObject IdentificationAreaMenuImageLeft = new EDDMenuDataObject(new AttributesProvider(IdentificationAreaMenuImageLeft_Attrs));
		public EDDMenuDataObject IdentificationAreaMenuImageRight = new EDDMenuDataObject(new AttributesProvider(IdentificationAreaMenuImageRight_Attrs));
		/// <summary>
		/// RootPageWithDeviceImage is a menu object; the only field here that is an image and
		/// starts with Root is Root_Image, declared after the numbered run. The two are built
		/// independently and this class does not tie them together.
		/// </summary>
		public EDDMenuDataObject RootPageWithDeviceImage = new EDDMenuDataObject(new AttributesProvider(RootPageWithDeviceImage_Attrs));
		/// <summary>
		/// OnlineDeviceMenu is the last menu without a numeric suffix before the long run of
		/// Online_ entries, and it is built from its own attributes member.
		/// </summary>
		public EDDMenuDataObject OnlineDeviceMenu = new EDDMenuDataObject(new AttributesProvider(OnlineDeviceMenu_Attrs));
		/// <summary>
		/// Each Online_ name below carries two numbers and a trailing instance number, and the same
		/// full name plus _Attrs is the attributes member it reads. Renaming a field therefore
		/// means renaming its attributes member too, or the initializer stops compiling. The run is
		/// ordered by ascending first number, except that each Online_Record_ entry sits directly
		/// after the entry whose first number equals its own second number; keep that layout when
		/// inserting new entries.
		/// </summary>
		public EDDMenuDataObject Online_MainElectronicTempPage_19910118_1377815273_1 = new EDDMenuDataObject(new AttributesProvider(Online_MainElectronicTempPage_19910118_1377815273_1_Attrs));
		public EDDMenuDataObject Online_ArbitraryUnitsPage_23068010_358753815_1 = new EDDMenuDataObject(new AttributesProvider(Online_ArbitraryUnitsPage_23068010_358753815_1_Attrs));
		public EDDMenuDataObject Online_DisplayPage_35783678_1153713834_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayPage_35783678_1153713834_1_Attrs));
		public EDDMenuDataObject Online_MSPTestPointsPage_37763752_235662438_1 = new EDDMenuDataObject(new AttributesProvider(Online_MSPTestPointsPage_37763752_235662438_1_Attrs));
		public EDDMenuDataObject Online_DisplayInfoPage_45940657_1923762140_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayInfoPage_45940657_1923762140_1_Attrs));
		public EDDMenuDataObject Online_HARTDeviceInfoPage2_63136101_1961183064_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTDeviceInfoPage2_63136101_1961183064_1_Attrs));
		/// <summary>
		/// Online_TotalizersExpert and Online_TotalizersExpertPage, further down, share most of
		/// their stem, and only the numbers tell them apart. The numeric part is what keeps such
		/// names unique, since C# forbids two fields with the same name in one class.
		/// </summary>
		public EDDMenuDataObject Online_TotalizersExpert_82923521_470353988_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalizersExpert_82923521_470353988_1_Attrs));
		public EDDMenuDataObject Online_AmpSettings_96644608_1594876506_1 = new EDDMenuDataObject(new AttributesProvider(Online_AmpSettings_96644608_1594876506_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticListExpertPage_98247210_694848148_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticListExpertPage_98247210_694848148_1_Attrs));
		public EDDMenuDataObject Online_PlantFormulaNames_103143768_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Online_PlantFormulaNames_103143768_324958438_1_Attrs));
		public EDDMenuDataObject Online_ExpertPage_112223848_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_ExpertPage_112223848_2144664700_1_Attrs));
		public EDDMenuDataObject Online_HARTInfoPage_112462337_257645326_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInfoPage_112462337_257645326_1_Attrs));
		public EDDMenuDataObject Online_TotalizersExpertPage_113843373_82923521_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalizersExpertPage_113843373_82923521_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatMonitoringResultExpert_119562683_129948740_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatMonitoringResultExpert_119562683_129948740_1_Attrs));
		public EDDMenuDataObject Online_Administration_121608337_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_Administration_121608337_1645818079_1_Attrs));
		public EDDMenuDataObject Online_CalibrationPage_122689261_588563044_1 = new EDDMenuDataObject(new AttributesProvider(Online_CalibrationPage_122689261_588563044_1_Attrs));
		public EDDMenuDataObject Online_PlantFormulaValues_125914508_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Online_PlantFormulaValues_125914508_324958438_1_Attrs));
		/// <summary>
		/// Several Heartbeat menus follow with near-identical stems, such as Online_HeartbeatExpert
		/// here and Online_HeartbeatBaseSettingsExpert and
		/// Online_HeartbeatPerformVerificationExpert below. Each still gets its own provider and
		/// attributes member; none reuses this one.
		/// </summary>
		public EDDMenuDataObject Online_HeartbeatExpert_129948740_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatExpert_129948740_2062307054_1_Attrs));
		/// <summary>
		/// Online_ElectrodeCleaningCircuitry appears twice in this run with different numbers, here
		/// and further down. The two are separate objects with separate attribute members, so
		/// changing one has no effect on the other.
		/// </summary>
		public EDDMenuDataObject Online_ElectrodeCleaningCircuitry_135147147_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_ElectrodeCleaningCircuitry_135147147_1645818079_1_Attrs));
		public EDDMenuDataObject Online_MainBoardInfoPage_149054433_984944385_1 = new EDDMenuDataObject(new AttributesProvider(Online_MainBoardInfoPage_149054433_984944385_1_Attrs));
		public EDDMenuDataObject Online_EmptyPipeDetection_154751816_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Online_EmptyPipeDetection_154751816_1142674156_1_Attrs));
		public EDDMenuDataObject Online_CoatingPropertiesPage_161936126_1635201968_1 = new EDDMenuDataObject(new AttributesProvider(Online_CoatingPropertiesPage_161936126_1635201968_1_Attrs));
		public EDDMenuDataObject Online_DisplayOperationPage_169684237_1654082446_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayOperationPage_169684237_1654082446_1_Attrs));
		public EDDMenuDataObject Online_SpecialFormulas_173873252_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Online_SpecialFormulas_173873252_324958438_1_Attrs));
		public EDDMenuDataObject Online_SensorAdjustment_176192172_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensorAdjustment_176192172_1645818079_1_Attrs));
		public EDDMenuDataObject Online_EventLogBookExpert_178815115_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventLogBookExpert_178815115_2062307054_1_Attrs));
		public EDDMenuDataObject Online_DiagConfigSensorPage_179405395_672244097_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagConfigSensorPage_179405395_672244097_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatPerformVerificationExpert_190471456_129948740_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatPerformVerificationExpert_190471456_129948740_1_Attrs));
		public EDDMenuDataObject Online_ModuleSensor_198074752_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_ModuleSensor_198074752_2062307054_1_Attrs));
		public EDDMenuDataObject Online_DisplayExpert_203433788_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayExpert_203433788_1354255253_1_Attrs));
		public EDDMenuDataObject Online_SimulationExpertPage1_214148137_1119281749_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationExpertPage1_214148137_1119281749_1_Attrs));
		public EDDMenuDataObject Online_SimulationPage3_232086691_396879129_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationPage3_232086691_396879129_1_Attrs));
		public EDDMenuDataObject Online_DeviceInfoExpert_233893268_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_DeviceInfoExpert_233893268_2062307054_1_Attrs));
		public EDDMenuDataObject Online_EventHandlingPage_234410917_414131171_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventHandlingPage_234410917_414131171_1_Attrs));
		/// <summary>
		/// Online_TestPoints is followed later by three pages whose names end with its first number
		/// as their second number: MSPTestPoints, TestPointsPage and CoatingTestPoints. The code
		/// itself treats them as four unrelated fields.
		/// </summary>
		public EDDMenuDataObject Online_TestPoints_235662438_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_TestPoints_235662438_1828870972_1_Attrs));
		public EDDMenuDataObject Online_Operation_241654728_1654082446_1 = new EDDMenuDataObject(new AttributesProvider(Online_Operation_241654728_1654082446_1_Attrs));
		public EDDMenuDataObject Online_MediumTemperaturePage_253804039_1410721913_1 = new EDDMenuDataObject(new AttributesProvider(Online_MediumTemperaturePage_253804039_1410721913_1_Attrs));
		public EDDMenuDataObject Online_MinMaxValuesPage_255775407_882679735_1 = new EDDMenuDataObject(new AttributesProvider(Online_MinMaxValuesPage_255775407_882679735_1_Attrs));
		public EDDMenuDataObject Online_HARTInfo_257645326_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInfo_257645326_856299787_1_Attrs));
		public EDDMenuDataObject Online_OutputConditioningSelection_302374515_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputConditioningSelection_302374515_1121424190_1_Attrs));
		public EDDMenuDataObject Online_InventoryCounterPage_310972542_1963813280_1 = new EDDMenuDataObject(new AttributesProvider(Online_InventoryCounterPage_310972542_1963813280_1_Attrs));
		public EDDMenuDataObject Online_PFSOutputSelection_312763988_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_PFSOutputSelection_312763988_1121424190_1_Attrs));
		/// <summary>
		/// Online_PlantFormulas occurs twice: here and as
		/// Online_PlantFormulas_474537245_324958438_1 further down. Both names are legal only
		/// because their numbers differ, and each object reads a different attributes member, so
		/// code that looks fields up by stem alone would find two matches.
		/// </summary>
		public EDDMenuDataObject Online_PlantFormulas_324958438_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Online_PlantFormulas_324958438_1354255253_1_Attrs));
		public EDDMenuDataObject Online_SimulationPage2_343566690_396879129_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationPage2_343566690_396879129_1_Attrs));
		public EDDMenuDataObject Online_DiagConfigConfigPage_343683031_672244097_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagConfigConfigPage_343683031_672244097_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatBaseSettingsExpert_351126796_1768281044_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs));
		public EDDMenuDataObject Online_ArbitraryUnits_358753815_1012299316_1 = new EDDMenuDataObject(new AttributesProvider(Online_ArbitraryUnits_358753815_1012299316_1_Attrs));
		public EDDMenuDataObject Online_OutputValues_359665482_1854475706_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputValues_359665482_1854475706_1_Attrs));
		public EDDMenuDataObject Online_EmptyPipeDetPage_373016845_154751816_1 = new EDDMenuDataObject(new AttributesProvider(Online_EmptyPipeDetPage_373016845_154751816_1_Attrs));
		public EDDMenuDataObject Online_Simulation_396879129_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_Simulation_396879129_862378087_1_Attrs));
		public EDDMenuDataObject Online_CurrentOutputXSelection_399067624_1722825862_1 = new EDDMenuDataObject(new AttributesProvider(Online_CurrentOutputXSelection_399067624_1722825862_1_Attrs));
		public EDDMenuDataObject Online_CDIEthernetConfig_399072945_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Online_CDIEthernetConfig_399072945_1342548974_1_Attrs));
		public EDDMenuDataObject Online_EventHandling_414131171_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventHandling_414131171_1354255253_1_Attrs));
		public EDDMenuDataObject Online_LowFlowCutoffPage_437986299_956782817_1 = new EDDMenuDataObject(new AttributesProvider(Online_LowFlowCutoffPage_437986299_956782817_1_Attrs));
		public EDDMenuDataObject Online_SimulationPage1_455046690_396879129_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationPage1_455046690_396879129_1_Attrs));
		public EDDMenuDataObject Online_MeasuredValuesExpert_470353988_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_MeasuredValuesExpert_470353988_1828870972_1_Attrs));
		/// <summary>
		/// Second Online_PlantFormulas field; its own attributes member, not the one used by the
		/// earlier field of the same stem, supplies its attributes.
		/// </summary>
		public EDDMenuDataObject Online_PlantFormulas_474537245_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Online_PlantFormulas_474537245_324958438_1_Attrs));
		public EDDMenuDataObject Online_PFSOutputPageExpert_476010285_1292735780_1 = new EDDMenuDataObject(new AttributesProvider(Online_PFSOutputPageExpert_476010285_1292735780_1_Attrs));
		public EDDMenuDataObject Online_PFSOutputSelection_479315506_312763988_1 = new EDDMenuDataObject(new AttributesProvider(Online_PFSOutputSelection_479315506_312763988_1_Attrs));
		public EDDMenuDataObject Online_InputSimulation_497340733_1594876506_1 = new EDDMenuDataObject(new AttributesProvider(Online_InputSimulation_497340733_1594876506_1_Attrs));
		public EDDMenuDataObject Online_EventLogBook_512968527_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventLogBook_512968527_862378087_1_Attrs));
		public EDDMenuDataObject Online_Display_1_559235389_1202910706_1 = new EDDMenuDataObject(new AttributesProvider(Online_Display_1_559235389_1202910706_1_Attrs));
		public EDDMenuDataObject Online_HARTOutputOutputPage_563333717_1490216632_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTOutputOutputPage_563333717_1490216632_1_Attrs));
		public EDDMenuDataObject Online_EmptyPipeDetectionSelection_563428578_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_EmptyPipeDetectionSelection_563428578_1121424190_1_Attrs));
		public EDDMenuDataObject Online_HARTConfig_571315688_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTConfig_571315688_856299787_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatVerificationResult_587063184_821744891_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatVerificationResult_587063184_821744891_1_Attrs));
		public EDDMenuDataObject Online_Calibration_588563044_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_Calibration_588563044_1828870972_1_Attrs));
		public EDDMenuDataObject Online_SensorAdjustmentExpertPage_593382011_732696324_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensorAdjustmentExpertPage_593382011_732696324_1_Attrs));
		public EDDMenuDataObject Online_SystemUnits_605470556_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_SystemUnits_605470556_1645818079_1_Attrs));
		public EDDMenuDataObject Online_SensPropertiesPage_609670868_1635201968_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensPropertiesPage_609670868_1635201968_1_Attrs));
		public EDDMenuDataObject Online_AmpAdjustmentPage_628538981_96644608_1 = new EDDMenuDataObject(new AttributesProvider(Online_AmpAdjustmentPage_628538981_96644608_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatMonitoringResult_668291252_1278170632_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatMonitoringResult_668291252_1278170632_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticConfig_672244097_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticConfig_672244097_1342548974_1_Attrs));
		public EDDMenuDataObject Online_CommonPFSPageExpert_681381843_1292735780_1 = new EDDMenuDataObject(new AttributesProvider(Online_CommonPFSPageExpert_681381843_1292735780_1_Attrs));
		public EDDMenuDataObject Online_CalibrationHistory_690891200_588563044_1 = new EDDMenuDataObject(new AttributesProvider(Online_CalibrationHistory_690891200_588563044_1_Attrs));
		public EDDMenuDataObject Online_MessageFormulas_691475899_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Online_MessageFormulas_691475899_324958438_1_Attrs));
		public EDDMenuDataObject Online_ManagementPage_693853669_1978406533_1 = new EDDMenuDataObject(new AttributesProvider(Online_ManagementPage_693853669_1978406533_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticListExpert_694848148_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticListExpert_694848148_2062307054_1_Attrs));
		/// <summary>
		/// The _1, _2 and _3 endings give three separate objects with the same stem and the same
		/// two numbers, each with its own attributes member. Adding a fourth instance takes a new
		/// field and a new _Attrs member with the _4 ending; nothing here generates instances by
		/// count.
		/// </summary>
		public EDDMenuDataObject Online_TotalInventoryCounterPage_697036366_902103066_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterPage_697036366_902103066_1_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounterPage_697036366_902103066_2 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterPage_697036366_902103066_2_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounterPage_697036366_902103066_3 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterPage_697036366_902103066_3_Attrs));
		public EDDMenuDataObject Online_CalibrationHistoryPage_702886861_690891200_1 = new EDDMenuDataObject(new AttributesProvider(Online_CalibrationHistoryPage_702886861_690891200_1_Attrs));
		public EDDMenuDataObject Online_CurrentOutXExpert_712628691_1527585532_1 = new EDDMenuDataObject(new AttributesProvider(Online_CurrentOutXExpert_712628691_1527585532_1_Attrs));
		public EDDMenuDataObject Online_SensorAdjustmentExpert_732696324_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensorAdjustmentExpert_732696324_1828870972_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatMonitoringResult_749297584_668291252_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatMonitoringResult_749297584_668291252_1_Attrs));
		public EDDMenuDataObject Online_SensorAdjustmentPage_753900842_176192172_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensorAdjustmentPage_753900842_176192172_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticsExpertPage_775692139_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticsExpertPage_775692139_2062307054_1_Attrs));
		public EDDMenuDataObject Online_SensorInfoPage_801480322_198074752_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensorInfoPage_801480322_198074752_1_Attrs));
		public EDDMenuDataObject Online_CDIEthernetConfig_816274758_399072945_1 = new EDDMenuDataObject(new AttributesProvider(Online_CDIEthernetConfig_816274758_399072945_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatVerificationResult_821744891_1278170632_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatVerificationResult_821744891_1278170632_1_Attrs));
		public EDDMenuDataObject Online_PageDiagnosticList_840982329_1748125528_1 = new EDDMenuDataObject(new AttributesProvider(Online_PageDiagnosticList_840982329_1748125528_1_Attrs));
		public EDDMenuDataObject Online_HARTOutput_856299787_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTOutput_856299787_1342548974_1_Attrs));
		/// <summary>
		/// One of four Online_ entries whose second number is 0, the others being Setup,
		/// DisplayOperation and Expert. The initializer for each of them is the same pattern as for
		/// every other menu here.
		/// </summary>
		public EDDMenuDataObject Online_Diagnostics_862378087_0_1 = new EDDMenuDataObject(new AttributesProvider(Online_Diagnostics_862378087_0_1_Attrs));
		public EDDMenuDataObject Online_TestPointsPage_862543935_235662438_1 = new EDDMenuDataObject(new AttributesProvider(Online_TestPointsPage_862543935_235662438_1_Attrs));
		public EDDMenuDataObject Online_Application_882533553_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_Application_882533553_2144664700_1_Attrs));
		public EDDMenuDataObject Online_MinMaxValues_882679735_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_MinMaxValues_882679735_2062307054_1_Attrs));
		/// <summary>
		/// Another triplet of instances. Like the other triplets, the three objects are built in
		/// written order, _1 first, but since none reads another, that order carries no meaning for
		/// their contents.
		/// </summary>
		public EDDMenuDataObject Online_TotalInventoryCounter_902103066_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounter_902103066_1645818079_1_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounter_902103066_1645818079_2 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounter_902103066_1645818079_2_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounter_902103066_1645818079_3 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounter_902103066_1645818079_3_Attrs));
		public EDDMenuDataObject Online_HeartbeatVerificationResultExpert_903610764_1422363970_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatVerificationResultExpert_903610764_1422363970_1_Attrs));
		/// <summary>
		/// The HARTBurstConfigXPage instances alternate with the Online_Record_BurstMessage
		/// instances of the same number: page _1, record _1, page _2, and so on. This places each
		/// record directly after the page whose first number is its own second number, which is
		/// also why the record entries break the ascending order of first numbers.
		/// </summary>
		public EDDMenuDataObject Online_HARTBurstConfigXPage_937555571_1762106666_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfigXPage_937555571_1762106666_1_Attrs));
		/// <summary>
		/// The first number here is smaller than that of its neighbours. This is the one kind of
		/// exception to the ascending layout described at the start of the run, not a misplaced
		/// entry.
		/// </summary>
		public EDDMenuDataObject Online_Record_BurstMessage_422542104_937555571_1 = new EDDMenuDataObject(new AttributesProvider(Online_Record_BurstMessage_422542104_937555571_1_Attrs));
		public EDDMenuDataObject Online_HARTBurstConfigXPage_937555571_1762106666_2 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfigXPage_937555571_1762106666_2_Attrs));
		public EDDMenuDataObject Online_Record_BurstMessage_422542104_937555571_2 = new EDDMenuDataObject(new AttributesProvider(Online_Record_BurstMessage_422542104_937555571_2_Attrs));
		public EDDMenuDataObject Online_HARTBurstConfigXPage_937555571_1762106666_3 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfigXPage_937555571_1762106666_3_Attrs));
		public EDDMenuDataObject Online_Record_BurstMessage_422542104_937555571_3 = new EDDMenuDataObject(new AttributesProvider(Online_Record_BurstMessage_422542104_937555571_3_Attrs));
		/// <summary>
		/// Online_LowFlowCutoff is spelled with a lowercase off, while the
		/// Online_LowFlowCutOffSelection entries below use an uppercase Off. A case-sensitive
		/// search for one form will miss the other.
		/// </summary>
		public EDDMenuDataObject Online_LowFlowCutoff_956782817_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Online_LowFlowCutoff_956782817_1142674156_1_Attrs));
		public EDDMenuDataObject Online_ModuleISM_978562732_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_ModuleISM_978562732_2062307054_1_Attrs));
		public EDDMenuDataObject Online_ModuleMainboard_984944385_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_ModuleMainboard_984944385_2062307054_1_Attrs));
		public EDDMenuDataObject Online_ProcessVariablesAdjustment_995442909_732696324_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessVariablesAdjustment_995442909_732696324_1_Attrs));
		public EDDMenuDataObject Online_HARTInputSelection_1004902476_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInputSelection_1004902476_1121424190_1_Attrs));
		public EDDMenuDataObject Online_ProcessAdjustmentPage_1005184094_995442909_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessAdjustmentPage_1005184094_995442909_1_Attrs));
		public EDDMenuDataObject Online_SystemUnitsExpert_1012299316_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_SystemUnitsExpert_1012299316_1828870972_1_Attrs));
		public EDDMenuDataObject Online_ExternalCompensationPage_1016403727_2037851406_1 = new EDDMenuDataObject(new AttributesProvider(Online_ExternalCompensationPage_1016403727_2037851406_1_Attrs));
		public EDDMenuDataObject Online_OperationPage_1052841566_241654728_1 = new EDDMenuDataObject(new AttributesProvider(Online_OperationPage_1052841566_241654728_1_Attrs));
		public EDDMenuDataObject Online_SetupPage_1072054479_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_SetupPage_1072054479_1121424190_1_Attrs));
		public EDDMenuDataObject Online_SimulationExpert_1119281749_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationExpert_1119281749_2062307054_1_Attrs));
		/// <summary>
		/// Online_Setup, with second number 0, has many entries below and above whose second number
		/// matches its first number, such as Online_AdvancedSetup and
		/// Online_CurrentOutputSelection. Nothing in this class uses that match; each field is
		/// still built on its own.
		/// </summary>
		public EDDMenuDataObject Online_Setup_1121424190_0_1 = new EDDMenuDataObject(new AttributesProvider(Online_Setup_1121424190_0_1_Attrs));
		public EDDMenuDataObject Online_LowFlowCutOffSelection_1121630497_1652693260_1 = new EDDMenuDataObject(new AttributesProvider(Online_LowFlowCutOffSelection_1121630497_1652693260_1_Attrs));
		public EDDMenuDataObject Online_EventLogBookExpertPage_1131976728_178815115_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventLogBookExpertPage_1131976728_178815115_1_Attrs));
		public EDDMenuDataObject Online_ProcessValues_1135896965_1854475706_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessValues_1135896965_1854475706_1_Attrs));
		public EDDMenuDataObject Online_ProcessParameters_1142674156_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessParameters_1142674156_1828870972_1_Attrs));
		public EDDMenuDataObject Online_SimulationExpertPage3_1150010538_1119281749_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationExpertPage3_1150010538_1119281749_1_Attrs));
		public EDDMenuDataObject Online_Display_1153713834_1654082446_1 = new EDDMenuDataObject(new AttributesProvider(Online_Display_1153713834_1654082446_1_Attrs));
		public EDDMenuDataObject Online_MessageNumbers_1157377631_324958438_1 = new EDDMenuDataObject(new AttributesProvider(Online_MessageNumbers_1157377631_324958438_1_Attrs));
		public EDDMenuDataObject Online_ProcessValuesExpertPage_1183723861_1404910661_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessValuesExpertPage_1183723861_1404910661_1_Attrs));
		public EDDMenuDataObject Online_HARTInput_1187103560_1342548974_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInput_1187103560_1342548974_1_Attrs));
		public EDDMenuDataObject Online_Output1Page_1192274389_359665482_1 = new EDDMenuDataObject(new AttributesProvider(Online_Output1Page_1192274389_359665482_1_Attrs));
		public EDDMenuDataObject Online_DisplaySetup_1202910706_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplaySetup_1202910706_1645818079_1_Attrs));
		public EDDMenuDataObject Online_HARTInputConfiguration_1209813798_1187103560_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInputConfiguration_1209813798_1187103560_1_Attrs));
		public EDDMenuDataObject Online_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1 = new EDDMenuDataObject(new AttributesProvider(Online_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_Attrs));
		public EDDMenuDataObject Online_HARTInputInput_1231377116_1187103560_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInputInput_1231377116_1187103560_1_Attrs));
		public EDDMenuDataObject Online_Heartbeat_1278170632_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_Heartbeat_1278170632_862378087_1_Attrs));
		public EDDMenuDataObject Online_AdditionalPFSPageExpert_1289188113_1292735780_1 = new EDDMenuDataObject(new AttributesProvider(Online_AdditionalPFSPageExpert_1289188113_1292735780_1_Attrs));
		public EDDMenuDataObject Online_PulseFreqStatOutExpert_1292735780_1527585532_1 = new EDDMenuDataObject(new AttributesProvider(Online_PulseFreqStatOutExpert_1292735780_1527585532_1_Attrs));
		public EDDMenuDataObject Online_TotalizerPage_1307359205_1656662337_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalizerPage_1307359205_1656662337_1_Attrs));
		public EDDMenuDataObject Online_OutputValuesExpert_1330342154_470353988_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputValuesExpert_1330342154_470353988_1_Attrs));
		public EDDMenuDataObject Online_Communication_1342548974_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_Communication_1342548974_2144664700_1_Attrs));
		public EDDMenuDataObject Online_System_1354255253_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_System_1354255253_2144664700_1_Attrs));
		public EDDMenuDataObject Online_AmpSettingsPage_1366316138_96644608_1 = new EDDMenuDataObject(new AttributesProvider(Online_AmpSettingsPage_1366316138_96644608_1_Attrs));
		public EDDMenuDataObject Online_MainElectronicTemperature_1377815273_882679735_1 = new EDDMenuDataObject(new AttributesProvider(Online_MainElectronicTemperature_1377815273_882679735_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatMonitoringResultExpert_1391426156_119562683_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatMonitoringResultExpert_1391426156_119562683_1_Attrs));
		/// <summary>
		/// Triplet of expert counter menus, matching in count the Online_TotalInventoryCounter and
		/// Online_TotalInventoryCounterPage triplets earlier and the
		/// Online_TotalInventoryCounterExpertPage triplet later. Keep all these triplets in step
		/// when adding or removing an instance, since each is declared by hand.
		/// </summary>
		public EDDMenuDataObject Online_TotalInventoryCounterExpert_1403155563_882533553_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterExpert_1403155563_882533553_1_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounterExpert_1403155563_882533553_2 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterExpert_1403155563_882533553_2_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounterExpert_1403155563_882533553_3 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterExpert_1403155563_882533553_3_Attrs));
		public EDDMenuDataObject Online_ProcessValuesExpert_1404910661_470353988_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessValuesExpert_1404910661_470353988_1_Attrs));
		public EDDMenuDataObject Online_MediumTemperature_1410721913_882679735_1 = new EDDMenuDataObject(new AttributesProvider(Online_MediumTemperature_1410721913_882679735_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatVerificationResultExpert_1422363970_129948740_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatVerificationResultExpert_1422363970_129948740_1_Attrs));
		public EDDMenuDataObject Online_CDIDeviceInfoPage_1438133376_1961183064_1 = new EDDMenuDataObject(new AttributesProvider(Online_CDIDeviceInfoPage_1438133376_1961183064_1_Attrs));
		public EDDMenuDataObject Online_DiagConfigProcessPage_1440788645_672244097_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagConfigProcessPage_1440788645_672244097_1_Attrs));
		public EDDMenuDataObject Online_OutputValuesExpertPage1_1456564543_1330342154_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputValuesExpertPage1_1456564543_1330342154_1_Attrs));
		public EDDMenuDataObject Online_EventClassConfigurationPage_1460675987_1767103922_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventClassConfigurationPage_1460675987_1767103922_1_Attrs));
		public EDDMenuDataObject Online_DisplayPage1_1461476723_203433788_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayPage1_1461476723_203433788_1_Attrs));
		public EDDMenuDataObject Online_HARTOutputOutput_1490216632_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTOutputOutput_1490216632_856299787_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticsPage_1506925551_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticsPage_1506925551_862378087_1_Attrs));
		public EDDMenuDataObject Online_AdvancedSetupPage_1519792463_1645818079_1 = new EDDMenuDataObject(new AttributesProvider(Online_AdvancedSetupPage_1519792463_1645818079_1_Attrs));
		public EDDMenuDataObject Online_Output_1527585532_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_Output_1527585532_2144664700_1_Attrs));
		public EDDMenuDataObject Online_EventLogBookPage_1539895527_512968527_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventLogBookPage_1539895527_512968527_1_Attrs));
		public EDDMenuDataObject Online_OutputConditioningSelectionCOX_1555347736_302374515_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputConditioningSelectionCOX_1555347736_302374515_1_Attrs));
		public EDDMenuDataObject Online_ApplicationPage_1589932907_882533553_1 = new EDDMenuDataObject(new AttributesProvider(Online_ApplicationPage_1589932907_882533553_1_Attrs));
		public EDDMenuDataObject Online_Amplifier_1594876506_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Online_Amplifier_1594876506_1354255253_1_Attrs));
		public EDDMenuDataObject Online_SensProperties_1635201968_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_SensProperties_1635201968_1828870972_1_Attrs));
		public EDDMenuDataObject Online_AdvancedSetup_1645818079_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_AdvancedSetup_1645818079_1121424190_1_Attrs));
		public EDDMenuDataObject Online_LowFlowCutOffSelection_1652693260_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_LowFlowCutOffSelection_1652693260_1121424190_1_Attrs));
		public EDDMenuDataObject Online_DisplayOperation_1654082446_0_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayOperation_1654082446_0_1_Attrs));
		public EDDMenuDataObject Online_Totalizers_1656662337_1854475706_1 = new EDDMenuDataObject(new AttributesProvider(Online_Totalizers_1656662337_1854475706_1_Attrs));
		public EDDMenuDataObject Online_Display_2_1665710045_1202910706_1 = new EDDMenuDataObject(new AttributesProvider(Online_Display_2_1665710045_1202910706_1_Attrs));
		public EDDMenuDataObject Online_HARTInputConfigurationPage_1668385972_1209813798_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInputConfigurationPage_1668385972_1209813798_1_Attrs));
		public EDDMenuDataObject Online_SystemUnitsPage_1683801102_605470556_1 = new EDDMenuDataObject(new AttributesProvider(Online_SystemUnitsPage_1683801102_605470556_1_Attrs));
		public EDDMenuDataObject Online_HARTInputInputPage_1690006560_1231377116_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInputInputPage_1690006560_1231377116_1_Attrs));
		public EDDMenuDataObject Online_DeviceInfoPage1_1692626498_1961183064_1 = new EDDMenuDataObject(new AttributesProvider(Online_DeviceInfoPage1_1692626498_1961183064_1_Attrs));
		/// <summary>
		/// Online_Record_ENPDeviceOrderCodeAPS appears twice, here and further down, with the same
		/// first number but different second numbers. They are two objects built from two
		/// attributes members, and the different second numbers are what keep their field names
		/// distinct.
		/// </summary>
		public EDDMenuDataObject Online_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1 = new EDDMenuDataObject(new AttributesProvider(Online_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_Attrs));
		public EDDMenuDataObject Online_EmptyPipeDetectionSelection_1706249590_563428578_1 = new EDDMenuDataObject(new AttributesProvider(Online_EmptyPipeDetectionSelection_1706249590_563428578_1_Attrs));
		public EDDMenuDataObject Online_ProcessParametersPage_1708772557_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessParametersPage_1708772557_1142674156_1_Attrs));
		public EDDMenuDataObject Online_CurrentOutputSelection_1722825862_1121424190_1 = new EDDMenuDataObject(new AttributesProvider(Online_CurrentOutputSelection_1722825862_1121424190_1_Attrs));
		public EDDMenuDataObject Online_SystemUnitsExpertPage_1728118317_1012299316_1 = new EDDMenuDataObject(new AttributesProvider(Online_SystemUnitsExpertPage_1728118317_1012299316_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticList_1748125528_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticList_1748125528_862378087_1_Attrs));
		public EDDMenuDataObject Online_ProcessValuesPage_1752801226_1135896965_1 = new EDDMenuDataObject(new AttributesProvider(Online_ProcessValuesPage_1752801226_1135896965_1_Attrs));
		public EDDMenuDataObject Online_SimulationExpertPage2_1755821161_1119281749_1 = new EDDMenuDataObject(new AttributesProvider(Online_SimulationExpertPage2_1755821161_1119281749_1_Attrs));
		/// <summary>
		/// Three HARTBurstConfigX instances, matching the three HARTBurstConfigXPage and three
		/// Online_Record_BurstMessage instances above and the three HARTBurstMessage instances near
		/// the end. The code keeps these counts aligned only by listing each field explicitly.
		/// </summary>
		public EDDMenuDataObject Online_HARTBurstConfigX_1762106666_2118029393_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfigX_1762106666_2118029393_1_Attrs));
		public EDDMenuDataObject Online_HARTBurstConfigX_1762106666_2118029393_2 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfigX_1762106666_2118029393_2_Attrs));
		public EDDMenuDataObject Online_HARTBurstConfigX_1762106666_2118029393_3 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfigX_1762106666_2118029393_3_Attrs));
		public EDDMenuDataObject Online_EventClassConfiguration_1767103922_414131171_1 = new EDDMenuDataObject(new AttributesProvider(Online_EventClassConfiguration_1767103922_414131171_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatBaseSettingsExpert_1768281044_129948740_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatBaseSettingsExpert_1768281044_129948740_1_Attrs));
		public EDDMenuDataObject Online_OutputConditioningSelectionPFSX_1772019769_302374515_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputConditioningSelectionPFSX_1772019769_302374515_1_Attrs));
		public EDDMenuDataObject Online_AdministrationPage_1804139763_121608337_1 = new EDDMenuDataObject(new AttributesProvider(Online_AdministrationPage_1804139763_121608337_1_Attrs));
		public EDDMenuDataObject Online_Sensors_1828870972_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_Sensors_1828870972_2144664700_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatPerformVerification_1842120153_1278170632_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatPerformVerification_1842120153_1278170632_1_Attrs));
		public EDDMenuDataObject Online_HARTInputSelectionPage_1847504969_1004902476_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTInputSelectionPage_1847504969_1004902476_1_Attrs));
		public EDDMenuDataObject Online_MeasuredValues_1854475706_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_MeasuredValues_1854475706_862378087_1_Attrs));
		public EDDMenuDataObject Online_ISMInfoPage_1858459153_978562732_1 = new EDDMenuDataObject(new AttributesProvider(Online_ISMInfoPage_1858459153_978562732_1_Attrs));
		public EDDMenuDataObject Online_ElectrodeCleaningCircuitry_1869087087_135147147_1 = new EDDMenuDataObject(new AttributesProvider(Online_ElectrodeCleaningCircuitry_1869087087_135147147_1_Attrs));
		public EDDMenuDataObject Online_OutputValuesExpertPage2_1898716992_1330342154_1 = new EDDMenuDataObject(new AttributesProvider(Online_OutputValuesExpertPage2_1898716992_1330342154_1_Attrs));
		public EDDMenuDataObject Online_CoatingTestPointsPage_1903038356_235662438_1 = new EDDMenuDataObject(new AttributesProvider(Online_CoatingTestPointsPage_1903038356_235662438_1_Attrs));
		public EDDMenuDataObject Online_Output2Page_1907335637_359665482_1 = new EDDMenuDataObject(new AttributesProvider(Online_Output2Page_1907335637_359665482_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatPerformVerificationExpert_1907859252_190471456_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatPerformVerificationExpert_1907859252_190471456_1_Attrs));
		public EDDMenuDataObject Online_ModuleDisplay_1923762140_2062307054_1 = new EDDMenuDataObject(new AttributesProvider(Online_ModuleDisplay_1923762140_2062307054_1_Attrs));
		public EDDMenuDataObject Online_CurrentOutput_X_ExpertPage1_1929636164_712628691_1 = new EDDMenuDataObject(new AttributesProvider(Online_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_Attrs));
		public EDDMenuDataObject Online_HeartbeatPerformVerification_1937724002_1842120153_1 = new EDDMenuDataObject(new AttributesProvider(Online_HeartbeatPerformVerification_1937724002_1842120153_1_Attrs));
		public EDDMenuDataObject Online_DisplayPage2_1946654580_203433788_1 = new EDDMenuDataObject(new AttributesProvider(Online_DisplayPage2_1946654580_203433788_1_Attrs));
		public EDDMenuDataObject Online_CurrentOutput_X_ExpertPage2_1953190596_712628691_1 = new EDDMenuDataObject(new AttributesProvider(Online_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_Attrs));
		public EDDMenuDataObject Online_DeviceInfo_1961183064_862378087_1 = new EDDMenuDataObject(new AttributesProvider(Online_DeviceInfo_1961183064_862378087_1_Attrs));
		public EDDMenuDataObject Online_InventoryCounter_1963813280_882533553_1 = new EDDMenuDataObject(new AttributesProvider(Online_InventoryCounter_1963813280_882533553_1_Attrs));
		public EDDMenuDataObject Online_DeviceInfoPage_1976468916_233893268_1 = new EDDMenuDataObject(new AttributesProvider(Online_DeviceInfoPage_1976468916_233893268_1_Attrs));
		/// <summary>
		/// Second Online_Record_ENPDeviceOrderCodeAPS field; it follows the entry whose first
		/// number matches its second number, as the record entries in this run do.
		/// </summary>
		public EDDMenuDataObject Online_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1 = new EDDMenuDataObject(new AttributesProvider(Online_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_Attrs));
		public EDDMenuDataObject Online_CurrentOutput_X_ExpertPage3_1976745029_712628691_1 = new EDDMenuDataObject(new AttributesProvider(Online_CurrentOutput_X_ExpertPage3_1976745029_712628691_1_Attrs));
		public EDDMenuDataObject Online_Management_1978406533_1354255253_1 = new EDDMenuDataObject(new AttributesProvider(Online_Management_1978406533_1354255253_1_Attrs));
		/// <summary>
		/// Last triplet in the numbered run. As with the others, each instance reads only the
		/// attributes member ending in its own instance number.
		/// </summary>
		public EDDMenuDataObject Online_TotalInventoryCounterExpertPage_2007123041_1403155563_1 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterExpertPage_2007123041_1403155563_1_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounterExpertPage_2007123041_1403155563_2 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterExpertPage_2007123041_1403155563_2_Attrs));
		public EDDMenuDataObject Online_TotalInventoryCounterExpertPage_2007123041_1403155563_3 = new EDDMenuDataObject(new AttributesProvider(Online_TotalInventoryCounterExpertPage_2007123041_1403155563_3_Attrs));
		public EDDMenuDataObject Online_OperationTotPage_2014832959_241654728_1 = new EDDMenuDataObject(new AttributesProvider(Online_OperationTotPage_2014832959_241654728_1_Attrs));
		public EDDMenuDataObject Online_ExternalCompensation_2037851406_1828870972_1 = new EDDMenuDataObject(new AttributesProvider(Online_ExternalCompensation_2037851406_1828870972_1_Attrs));
		public EDDMenuDataObject Online_HARTConfigPage_2044245045_571315688_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTConfigPage_2044245045_571315688_1_Attrs));
		public EDDMenuDataObject Online_DiagnosticsExpert_2062307054_2144664700_1 = new EDDMenuDataObject(new AttributesProvider(Online_DiagnosticsExpert_2062307054_2144664700_1_Attrs));
		public EDDMenuDataObject Online_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1 = new EDDMenuDataObject(new AttributesProvider(Online_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_Attrs));
		public EDDMenuDataObject Online_HARTBurstConfig_2118029393_856299787_1 = new EDDMenuDataObject(new AttributesProvider(Online_HARTBurstConfig_2118029393_856299787_1_Attrs));
		/// <summary>
		/// Final entry of the numbered run, with 0 as its second number. The next line switches
		/// back to image objects.
		/// </summary>
		public EDDMenuDataObject Online_Expert_2144664700_0_1 = new EDDMenuDataObject(new AttributesProvider(Online_Expert_2144664700_0_1_Attrs));
		/// <summary>
		/// Root_Image is an EDDImageDataObject built from its own attributes member, even though it
		/// sits after the menus. Its position is free to change, because no initializer reads it.
		/// </summary>
		public EDDImageDataObject Root_Image = new EDDImageDataObject(new AttributesProvider(Root_Image_Attrs));
		/// <summary>
		/// Both area images end with the same second number and instance number 1, and Right is
		/// declared before Left here, the reverse of the menu pair further up. Declaration order
		/// affects only creation order, which nothing here depends on.
		/// </summary>
		public EDDImageDataObject AreaMenuImageRight_425078829_2113184250_1_Image = new EDDImageDataObject(new AttributesProvider(AreaMenuImageRight_425078829_2113184250_1_Image_Attrs));
		public EDDImageDataObject AreaMenuImageLeft_1348997780_2113184250_1_Image = new EDDImageDataObject(new AttributesProvider(AreaMenuImageLeft_1348997780_2113184250_1_Image_Attrs));
		/// <summary>
		/// Upload_Root is a menu outside the Online_ naming scheme; the initializer builds it
		/// exactly like the others, from Upload_Root_Attrs.
		/// </summary>
		public EDDMenuDataObject Upload_Root = new EDDMenuDataObject(new AttributesProvider(Upload_Root_Attrs));
		/// <summary>
		/// The _Menu_Instance_ block gives each menu stem a numbered instance field, read from an
		/// attributes member with the same instance ending. Only PulseFrequencyState has a single
		/// instance here, although the numbered run above has several pulse-frequency-state pages;
		/// this class keeps no count of either.
		/// </summary>
		public EDDMenuDataObject PulseFrequencyState_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(PulseFrequencyState_Menu_Instance_1_Attrs));
		/// <summary>
		/// Three TotalInventoryCounter instances, in step with the counter triplets in the numbered
		/// run. Each instance number selects a different attributes member, so the three objects
		/// can differ only through those members.
		/// </summary>
		public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(TotalInventoryCounter_Menu_Instance_1_Attrs));
		public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_2 = new EDDMenuDataObject(new AttributesProvider(TotalInventoryCounter_Menu_Instance_2_Attrs));
		public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_3 = new EDDMenuDataObject(new AttributesProvider(TotalInventoryCounter_Menu_Instance_3_Attrs));
		/// <summary>
		/// HARTInput has one instance here, like most stems in this block; the fields carry the _1
		/// ending anyway, so a second instance would follow the same naming.
		/// </summary>
		public EDDMenuDataObject HARTInput_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(HARTInput_Menu_Instance_1_Attrs));
		/// <summary>
		/// Three HARTBurstMessage instances, matching the three HARTBurstConfigX,
		/// HARTBurstConfigXPage and Online_Record_BurstMessage instances in the numbered run, with
		/// no code linking them.
		/// </summary>
		public EDDMenuDataObject HARTBurstMessage_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(HARTBurstMessage_Menu_Instance_1_Attrs));
		public EDDMenuDataObject HARTBurstMessage_Menu_Instance_2 = new EDDMenuDataObject(new AttributesProvider(HARTBurstMessage_Menu_Instance_2_Attrs));
		public EDDMenuDataObject HARTBurstMessage_Menu_Instance_3 = new EDDMenuDataObject(new AttributesProvider(HARTBurstMessage_Menu_Instance_3_Attrs));
		/// <summary>
		/// CurrentOutput has a single instance, while the numbered run has three CurrentOutput_X
		/// expert pages under one parent number; these are distinct fields with distinct
		/// attributes.
		/// </summary>
		public EDDMenuDataObject CurrentOutput_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(CurrentOutput_Menu_Instance_1_Attrs));
		public EDDMenuDataObject Supervision_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Supervision_Menu_Instance_1_Attrs));
		public EDDMenuDataObject Standard_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Standard_Menu_Instance_1_Attrs));
		public EDDMenuDataObject CDIEthernet_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(CDIEthernet_Menu_Instance_1_Attrs));
		public EDDMenuDataObject HARTOutput_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(HARTOutput_Menu_Instance_1_Attrs));
		/// <summary>
		/// The Device, Flow, MIDSensor, Display and SystemUnit instances are each single and each
		/// built from the attributes member with their own full name.
		/// </summary>
		public EDDMenuDataObject Device_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Device_Menu_Instance_1_Attrs));
		public EDDMenuDataObject Flow_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Flow_Menu_Instance_1_Attrs));
		public EDDMenuDataObject MIDSensor_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(MIDSensor_Menu_Instance_1_Attrs));
		public EDDMenuDataObject Display_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(Display_Menu_Instance_1_Attrs));
		/// <summary>
		/// Last field initializer. If any constructor in the list throws, creating the container
		/// fails with that exception and no partly built container reaches the caller.
		/// </summary>
		public EDDMenuDataObject SystemUnit_Menu_Instance_1 = new EDDMenuDataObject(new AttributesProvider(SystemUnit_Menu_Instance_1_Attrs));

		/// <summary>
		/// The empty body relies entirely on the field initializers above, which C# runs before the
		/// implicit base() call, so all 259 objects (249 menus and 10 images) exist before any
		/// constructor code of HARTOnlineSessionBase or this class runs. The implicit call means
		/// the base class needs an accessible parameterless constructor. Every new container
		/// repeats all 259 allocations and providers.
		/// </summary>
		public DatasetOnlineMenuContainer()
		{
		}
	}
}
