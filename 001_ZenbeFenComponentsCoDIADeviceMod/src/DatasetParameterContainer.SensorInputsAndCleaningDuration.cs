/*
 * Declares one part of the dataset's parameter container: seven public enumerated and
 * bit-enumerated data-object fields, plus eleven private static factories that each return the
 * attribute array for one further parameter. Each factory is a single array expression with no
 * branching; it combines a HART communication value, a default, a range, a constraint rule type, a
 * unit, a label and a user level. Every factory's DependencyAttribute names a nested dependency
 * type and lists fields of this class by their exact names as strings, so renaming one of those
 * fields means updating every string that spells it. STD_LockingState_1 is listed by eight of the
 * eleven factories.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// Manages the parameters and global dependencies of the dataset "HA_11_3A_0201_5x1B".
	/// </summary>
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		
		/// <summary>
		/// Parameter &quot;SystemFilterMode&quot;. 
		/// </summary>
		public EDDEnumerated16DataObject MID_SystemFilterMode_1;
		
		/// <summary>
		/// Parameter &quot;ExternalInputSelector&quot;. 
		/// </summary>
		public EDDEnumerated16DataObject MID_ExternalInputSelector_1;
		
		/// <summary>
		/// Parameter &quot;LockingState&quot;. 
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;
		
		/// <summary>
		/// Parameter &quot;SWOptionActiveOverview&quot;. 
		/// </summary>
		public EDDBitEnumerated32DataObject STD_SWOptionActiveOverview_1;
		
		/// <summary>
		/// Parameter &quot;Temperature&quot;. 
		/// </summary>
		public EDDEnumerated16DataObject SU_Temperature_1;
		
		/// <summary>
		/// Parameter &quot;Conductivity&quot;. 
		/// </summary>
		public EDDEnumerated16DataObject SU_Conductivity_1;
		
		/// <summary>
		/// Parameter &quot;Density&quot;. 
		/// </summary>
		public EDDEnumerated16DataObject SU_Density_1;
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;TemperatureAdjust&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_TemperatureAdjust_1_Attrs()
		{
			// No default attribute appears here, unlike most factories. The range runs from
			// -1.4E21 to +1.4E21. The unit is fixed to Kelvin through ConstantUnitAttribute, and
			// the only field it names as a dependency is STD_LockingState_1.
			return new DataObjectDecoratorAttributeBase[] {
					new NotPrintableAttribute(), 
					new CommunicationConfigHARTAttribute(0x310), 
					new ConstantHelpLinkAttribute(@""), 
					new ConstantRangeAttribute(-1.400000E+021F, 1.400000E+021F), 
					new ConstantEDDEditDisplayFormatAttribute("6.4f"), 
					new ConstantUnitAttribute("DeviceModelResources", "Kelvin_K", "62979d9b-6178-354b-7589-623572461620", "K", "UNIT"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DependencyAttribute(typeof(MID_TemperatureAdjust_1_GlobalDep), "STD_LockingState_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "TemperatureAdjustment", "1968730c-f3db-a8b7-c1d4-cac5b6d8d104", "Temperature adjustment", "Temperature offset used for adjustment of electronic temperature measurement"), 
					new UserLevelAttribute(4)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;SystemFilterCIPDepth&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_SystemFilterCIPDepth_1_Attrs()
		{
			// The default 0x0F is 15, which lies inside the range 0x0A to 0x1E, that is 10 to 30.
			// Changing either bound so that it excludes 15 would leave the default outside its own
			// range. The dependency lists both STD_LockingState_1 and MID_SystemFilterMode_1, so
			// the filter-mode field feeds this parameter as well as the lock state. This is one of
			// three factories carrying DatasetAffinityAttribute(3, ...).
			return new DataObjectDecoratorAttributeBase[] {
					new CommunicationConfigHARTAttribute(0x2CC), 
					new NotVisibleAttribute(), 
					new ConstantHelpLinkAttribute(@""), 
					new ConstantU8DefaultAttribute(0x0F), 
					new ConstantRangeAttribute(0x0A, 0x1E), 
					new ConstraintAttribute(typeof(U8MinMaxRule)), 
					new DependencyAttribute(typeof(MID_SystemFilterCIPDepth_1_GlobalDep), "STD_LockingState_1", "MID_SystemFilterMode_1"), 
					new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter), 
					new ConstantLabelAttribute("DeviceModelResources", "CIPFilterDepth", "8ac1d9eb-d802-7e98-9cd6-9ae5fae6d05d", "CIP filter depth", "Filter depth for CIP mode (Cleaning In Process)"), 
					new UserLevelAttribute(3)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;InputTemperature&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_InputTemperature_1_Attrs()
		{
			// This parameter uses dynamic default, range and unit attributes, and its dependency
			// names SU_Temperature_1 together with MID_ExternalInputSelector_1. The range bounds
			// are each 273.15 below ±100000: -100000 - 273.15 = -100273.15 and 100000 - 273.15 =
			// 99726.85. The default -273.15 sits inside that range. It is marked NotPersistent,
			// and the same holds for the InputDensity factory.
			return new DataObjectDecoratorAttributeBase[] {
					new NotPersistentAttribute(), 
					new CommunicationConfigHARTAttribute(0x350), 
					new NotVisibleAttribute(), 
					new ConstantHelpLinkAttribute("MID_InputTemperature_1_1.html"), 
					new DynamicFloatDefaultAttribute(-2.731500E+002F), 
					new DynamicRangeAttribute(-1.0027315E+005F, 9.972685E+004F), 
					new ConstantEDDEditDisplayFormatAttribute("6.1f"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DynamicUnitAttribute("DeviceModelResources", "_unit", "6fb6c0a8-856f-2161-8da3-5b7030262951", "unit", "UNIT"), 
					new DependencyAttribute(typeof(MID_InputTemperature_1_GlobalDep), "MID_ExternalInputSelector_1", "SU_Temperature_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "ExternalTemperature", "aff403ed-0cdb-a8bd-c9ea-b897e6c503ec", "External temperature", "no description available"), 
					new UserLevelAttribute(1, 5)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;CoatingSigmaFluid&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_CoatingSigmaFluid_1_Attrs()
		{
			// DeviceReadableWritableAttribute receives true and false here, as it does in the
			// ElectronicsTemperature factory. Both factories use UserLevelValidityAttribute
			// instead of UserLevelAttribute and declare no range attribute. The unit is dynamic,
			// and the only dependency listed is SU_Conductivity_1.
			return new DataObjectDecoratorAttributeBase[] {
					new DeviceReadableWritableAttribute(true, false), 
					new NotPrintableAttribute(), 
					new CommunicationConfigHARTAttribute(0x402), 
					new ConstantHelpLinkAttribute(@""), 
					new DynamicFloatDefaultAttribute(0.000000E+000F), 
					new ConstantEDDEditDisplayFormatAttribute("6.4f"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DynamicUnitAttribute("DeviceModelResources", "_unit", "6f88b7cb-896e-5024-769f-7a676a1f2b4c", "unit", "UNIT"), 
					new DependencyAttribute(typeof(MID_CoatingSigmaFluid_1_GlobalDep), "SU_Conductivity_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingSigmaFluid", "17535c6f-753c-eaf4-3357-f7371d320a0b", "CoatingSigmaFluid", "no description available"), 
					new UserLevelValidityAttribute(4)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;DesiredFullCoilLow&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_DesiredFullCoilLow_1_Attrs()
		{
			// The default 0xAE14 works out to 0xAE * 256 + 0x14 = 174 * 256 + 20 = 44564. The
			// range 0x00 to 0xFFFF spans the full unsigned 16-bit scale of 0 to 65535, so
			// U16MinMaxRule can only reject values that do not fit in 16 bits. The label strings
			// are passed exactly as they stand.
			return new DataObjectDecoratorAttributeBase[] {
					new NotPrintableAttribute(), 
					new CommunicationConfigHARTAttribute(0x33A), 
					new ConstantHelpLinkAttribute(@""), 
					new ConstantU16DefaultAttribute(0xAE14), 
					new ConstantRangeAttribute(0x00, 0xFFFF), 
					new ConstraintAttribute(typeof(U16MinMaxRule)), 
					new DependencyAttribute(typeof(MID_DesiredFullCoilLow_1_GlobalDep), "STD_LockingState_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Des. f. coil low", "1d383e19-720b-bf14-093f-2a0047124cbd", "Des. f. coil low", "adjust value for coil current"), 
					new UserLevelAttribute(4)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;InputDensity&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_InputDensity_1_Attrs()
		{
			// This is the only factory whose dependency names three fields: SU_Density_1,
			// MID_ExternalInputSelector_1 and STD_LockingState_1. Its default of 0 sits exactly on
			// the lower bound of the dynamic range 0 to 3E38, so that bound must stay at or below
			// 0 to keep the default valid. The help link follows the same naming pattern as the
			// other parameters that have one: field name plus "_1.html".
			return new DataObjectDecoratorAttributeBase[] {
					new NotPersistentAttribute(), 
					new CommunicationConfigHARTAttribute(0x33F), 
					new NotVisibleAttribute(), 
					new ConstantHelpLinkAttribute("MID_InputDensity_1_1.html"), 
					new DynamicFloatDefaultAttribute(0.000000E+000F), 
					new DynamicRangeAttribute(0.000000E+000F, 3.000000E+038F), 
					new ConstantEDDEditDisplayFormatAttribute("6.4f"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DynamicUnitAttribute("DeviceModelResources", "_unit", "67815c95-957e-5976-3855-021c31292d33", "unit", "UNIT"), 
					new DependencyAttribute(typeof(MID_InputDensity_1_GlobalDep), "SU_Density_1", "MID_ExternalInputSelector_1", "STD_LockingState_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "ExternalDensity", "b6c7fcfe-1509-a285-4665-5f79787d8664", "External density", "no description available"), 
					new UserLevelAttribute(1, 5)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;ECCDuration&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ECCDuration_1_Attrs()
		{
			// The default of 2 seconds lies inside the constant range of 0.01 to 30 seconds. The
			// format "6.2f" shows two decimals, enough to display the smallest allowed value,
			// 0.01. The dependency pairs STD_LockingState_1 with STD_SWOptionActiveOverview_1, the
			// same pair used by the ECCOffOn factory. This factory adds a ConstantHelpAttribute
			// tooltip on top of the label.
			return new DataObjectDecoratorAttributeBase[] {
					new CommunicationConfigHARTAttribute(0x30D), 
					new NotVisibleAttribute(), 
					new ConstantHelpLinkAttribute("MID_ECCDuration_1_1.html"), 
					new ConstantFloatDefaultAttribute(2.000000E+000F), 
					new ConstantRangeAttribute(1.000000E-002F, 3.000000E+001F), 
					new ConstantEDDEditDisplayFormatAttribute("6.2f"), 
					new ConstantUnitAttribute("DeviceModelResources", "Second_s", "628b9aa4-7f45-2a49-0206-e0d9e60b1620", "s", "UNIT"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DependencyAttribute(typeof(MID_ECCDuration_1_GlobalDep), "STD_LockingState_1", "STD_SWOptionActiveOverview_1"), 
					new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter), 
					new ConstantLabelAttribute("DeviceModelResources", "ECCDuration", "aff8fb96-9b85-003a-2c63-261e5b4c7aa5", "ECC duration", "duration of a single ECC-Event (Electrode Cleaning Circuitry)"), 
					new ConstantHelpAttribute("DeviceModelResources", "ECCDuration_TT", "c4f0fcf4-d345-2a1b-4549-254f596c8a89", "Enter the duration of electrode cleaning in seconds", "duration of a single ECC-Event (Electrode Cleaning Circuitry)"), 
					new UserLevelAttribute(1, 2)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;MeasuringPeriod&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_MeasuringPeriod_1_Attrs()
		{
			// The default of 60 ms falls inside the range of 50 to 1000 ms. The display format
			// "6.1f" gives one decimal place. The second argument passed to FloatMinMaxRule,
			// 1.0E-5, is the same value used by every float parameter in this class.
			return new DataObjectDecoratorAttributeBase[] {
					new CommunicationConfigHARTAttribute(0x2C6), 
					new ConstantHelpLinkAttribute("MID_MeasuringPeriod_1_1.html"), 
					new ConstantFloatDefaultAttribute(6.000000E+001F), 
					new ConstantRangeAttribute(5.000000E+001F, 1.000000E+003F), 
					new ConstantEDDEditDisplayFormatAttribute("6.1f"), 
					new ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "5c897b9b-927d-3a3a-613f-6265890b1628", "ms", "UNIT"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DependencyAttribute(typeof(MID_MeasuringPeriod_1_GlobalDep), "STD_LockingState_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "MeasuringPeriod", "c3f5f4e5-f9e8-9dbc-b4ee-805b516e7aa4", "Measuring period", "Measuring period"), 
					new UserLevelAttribute(1, 3)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;DACGain&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_DACGain_1_Attrs()
		{
			// The default 4096 sits within a range of ±3E38, so in practice only the
			// sign-symmetric float bounds constrain this value. The only dependency listed is
			// STD_LockingState_1.
			return new DataObjectDecoratorAttributeBase[] {
					new NotPrintableAttribute(), 
					new CommunicationConfigHARTAttribute(0x351), 
					new ConstantHelpLinkAttribute(@""), 
					new ConstantFloatDefaultAttribute(4.096000E+003F), 
					new ConstantRangeAttribute(-3.000000E+038F, 3.000000E+038F), 
					new ConstantEDDEditDisplayFormatAttribute("6.4f"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DependencyAttribute(typeof(MID_DACGain_1_GlobalDep), "STD_LockingState_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DAC Gain", "bfd9c7e5-c6d5-7b71-93f3-bea752236e94", "DAC Gain", "no description available"), 
					new UserLevelAttribute(4)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;ElectronicsTemperature&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ElectronicsTemperature_1_Attrs()
		{
			// This parameter shares its dependency on SU_Temperature_1 with the InputTemperature
			// factory, and like InputTemperature it uses a DynamicUnitAttribute. Its attribute set
			// mirrors the CoatingSigmaFluid factory: device read/write flags of true and false, no
			// range, and UserLevelValidityAttribute, here with the argument 3.
			return new DataObjectDecoratorAttributeBase[] {
					new DeviceReadableWritableAttribute(true, false), 
					new CommunicationConfigHARTAttribute(0x2C4), 
					new ConstantHelpLinkAttribute(@""), 
					new DynamicFloatDefaultAttribute(0.000000E+000F), 
					new ConstantEDDEditDisplayFormatAttribute("6.4f"), 
					new ConstraintAttribute(typeof(FloatMinMaxRule), 1.000000E-005F), 
					new DynamicUnitAttribute("DeviceModelResources", "_unit", "abfbb8c6-a59e-6f8b-9ba7-7565425e7ca0", "unit", "UNIT"), 
					new DependencyAttribute(typeof(MID_ElectronicsTemperature_1_GlobalDep), "SU_Temperature_1"), 
					new ConstantLabelAttribute("DeviceModelResources", "ElectronicTemperature", "241a5f31-8155-0a22-c9f4-c3cddfc2ef04", "Electronic temperature", "Temperature of the electronics"), 
					new UserLevelValidityAttribute(3)};
		}
		
		/// <summary>
		/// Build up the data object attributes for parameter &quot;ECCOffOn&quot;
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ECCOffOn_1_Attrs()
		{
			// The default 0x80EC, which is 33004, is an OffOn_ENUM16 value taken as written. It is
			// checked by EDDEnumValidationRule instead of a min/max rule, so a new default has to
			// be a member of that enumeration. Together with the ECCDuration and
			// SystemFilterCIPDepth factories, this is one of the three that carry
			// DatasetAffinityAttribute(3, ...).
			return new DataObjectDecoratorAttributeBase[] {
					new CommunicationConfigHARTAttribute(0x2CD), 
					new NotVisibleAttribute(), 
					new ConstantHelpLinkAttribute("MID_ECCOffOn_1_1.html"), 
					new ConstantU16DefaultAttribute(0x80EC), 
					new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16)), 
					new ConstraintAttribute(typeof(EDDEnumValidationRule)), 
					new DependencyAttribute(typeof(MID_ECCOffOn_1_GlobalDep), "STD_LockingState_1", "STD_SWOptionActiveOverview_1"), 
					new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter), 
					new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "99e4f1c1-fad2-7ea9-bcf7-cab2be4a4d91", "Electrode cleaning circuit", "Paramter to turn On/Off the ElectrodeCleaningCircuit"), 
					new ConstantHelpAttribute("DeviceModelResources", "ElectronicCleaningCircuit_TT", "b4d9cdfa-d3e7-73a2-e8db-c5b1cfbea1ce", "Enable the cyclic electrode cleaning circuit", "Paramter to turn On/Off the ElectrodeCleaningCircuit"), 
					new UserLevelAttribute(1, 2)};
		}
	}
}
