/*
 * Builds, for a set of IP calibration and current output parameters in the dataset container, the
 * decorator attribute array each one is described by. Every method is static and returns a newly
 * allocated array on each call, so a caller can keep or change its copy without touching
 * another's. The arrays are written out by hand rather than read from reflection or shared tables.
 * Names in the DependencyAttribute and RefreshParametersAttribute arrays are parameter keys given
 * as plain strings. Renaming a parameter elsewhere therefore needs the same string changed here,
 * because nothing in this code checks the strings.
 */
using System;

using Framework	= CoDIA.Extension.Frameworks.DataObjects.Framework;
using C_CoDIA		= CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoHART		= CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoRVE			= CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoRAD			= CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDA			= CoDIA.Extension.Frameworks.DataObjects.DataObjects;
using CoDOA			= CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoBeh			= CoDIA.Extension.Frameworks.DataObjects.Behaviors;
using CoDCA			= CoDIA.Extension.Frameworks.DataObjects.DataObjectCollections;
using CoCons		= CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CODATA_CP		= CoDIA.Extension.DataTypes.CodeProvider;

using DataTypes		= CoDIA.BasicDataTypes;

using CoEDD			= CoDIA.Extension.Frameworks.EDDDataObjects;
using CEDD			= CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoEDR			= CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase {

		/// <summary>
		/// Describes the calibration port address as an unsigned 16-bit value. The declared range 0
		/// to 65535 is the whole UInt16 span, so the U16MinMaxRule constraint cannot reject any
		/// value that fits the type. The value has a dependency on STD_LockingState_1 and carries
		/// user level 4, the same level as the calibration start/stop parameter below.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CDIIP_CalibrationPortAddress_1_Attrs()
		{
			// The array literal is evaluated on each call, so every call builds new attribute
			// instances rather than handing out a shared array.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new C_CoDIA.NotPrintableAttribute()
						,new CoHART.CommunicationConfigHARTAttribute((Int16)267)
						,new C_CoDIA.ConstantHelpLinkAttribute("")
						,new CoDOA.ConstantRangeAttribute((UInt16)(0), (UInt16)(65535))
						,new CoRAD.ConstraintAttribute(typeof(CoRVE.U16MinMaxRule))
						,new CoRAD.DependencyAttribute(typeof(CDIIP_CalibrationPortAddress_1_GlobalDep), new string[] { "STD_LockingState_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "PortAddress", "bafae4cc-f5e5-a298-cfbd-c69bbcc0f501", "Port address", "no description available")
						,new CEDD.UserLevelAttribute(  (UInt16)4 )
					};
			// The caller receives the array itself; there is no cached copy in this class that it
			// could alter.
			return attrs;
		}

		/// <summary>
		/// Describes calibration start/stop as a byte with default 0, whose allowed values come
		/// from the StopStart_ENUM8 list and are checked by EDDEnumValidationRule. Unlike the port
		/// address, it depends on LocalUserLevel as well as STD_LockingState_1. It also uses the
		/// dynamic form of the enumerated list attribute, where the adjust and power-on modes use
		/// the constant form.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CDIIP_CalibrationStartStop_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new C_CoDIA.NotPrintableAttribute()
						,new CoHART.CommunicationConfigHARTAttribute((Int16)268)
						,new C_CoDIA.ConstantHelpLinkAttribute("")
						,new C_CoDIA.ConstantU8DefaultAttribute((byte)(0))
						,new CEDD.DynamicEDDEnumeratedListAttribute(typeof(StopStart_ENUM8))
						,new CoRAD.ConstraintAttribute(typeof(CoEDR.EDDEnumValidationRule))
						,new CoRAD.DependencyAttribute(typeof(CDIIP_CalibrationStartStop_1_GlobalDep), new string[] { "LocalUserLevel", "STD_LockingState_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "CalibrationStartStop", "082b5932-6c71-0d8b-d2cc-d4d3a8d9d20d", "Calib Start/Stop", "no description available")
						,new CEDD.UserLevelAttribute(  (UInt16)4 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the MAC address as a string of at most 17 characters. The regex ^.{0,17}$
		/// accepts any characters, so it limits length only and leaves the format unchecked. For
		/// example, an 18-character string fails it and the empty string passes. The EDDStringSize
		/// of 17 matches that bound, and the default is a run of spaces. This array has no
		/// DependencyAttribute, and it uses UserLevelValidityAttribute(1) instead of
		/// UserLevelAttribute.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CDIIP_MACAddressString_1_Attrs()
		{
			// The two flags passed here are true then false; the output damping response time
			// below passes the same pair.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new CoEDD.DeviceReadableWritableAttribute((bool)(true), (bool)(false))
						,new CoHART.CommunicationConfigHARTAttribute((Int16)293)
						,new C_CoDIA.ConstantHelpLinkAttribute("CDIIP_MACAddressString_1_1.html")
						,new C_CoDIA.ConstantStringDefaultAttribute("                 ")
						,new C_CoDIA.ConstantStringValidationRegexAttribute("^.{0,17}$")
						,new CoRAD.ConstraintAttribute(typeof(CoCons.StringRegexValidationMatchRule))
						,new CEDD.EDDStringSizeAttribute(17)
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "MACAddress", "8abcd7f0-050c-7dbd-d173-5c5d4f08464d", "MAC address", "no description available")
						,new CEDD.UserLevelValidityAttribute((UInt16)(1))
					};
			return attrs;
		}

		/// <summary>
		/// Describes the current output adjust mode as a UInt16 drawn from
		/// CurrentAdjustMode_ENUM16, with default 33004. Its refresh list names the adjust mode
		/// itself together with the simulation mode, simulation value and both trim values. A
		/// change of mode is therefore tied to those four related parameters being read again. It
		/// is marked not persistent and carries user level 3.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_AdjustMode_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new C_CoDIA.NotPersistentAttribute()
						,new CoHART.CommunicationConfigHARTAttribute((Int16)176)
						,new C_CoDIA.ConstantHelpLinkAttribute("")
						,new C_CoDIA.ConstantU16DefaultAttribute((UInt16)(33004))
						,new CEDD.ConstantEDDEnumeratedListAttribute(typeof(CurrentAdjustMode_ENUM16))
						,new CoRAD.ConstraintAttribute(typeof(CoEDR.EDDEnumValidationRule))
						,new CoRAD.DependencyAttribute(typeof(CO_AdjustMode_1_GlobalDep), new string[] { "STD_LockingState_1" })
						,new CoRAD.RefreshParametersAttribute(new string[] { "CO_AdjustMode_1", "CO_SimulationMode_1", "CO_SimulationValue_1", "CO_TrimValueHi_1", "CO_TrimValueLo_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "TrimX", "54798986-5e85-1953-6b6f-5a011809180c", "Trim", "Adjust mode for process-specific re-calibration")
						,new CEDD.UserLevelAttribute(  (UInt16)3 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the fixed output current as a float with default 22.5, displayed with format
		/// 6.2f and a unit taken from a dynamic unit attribute. Its range spans Single.MinValue to
		/// Single.MaxValue, so the 22.5 default and any finite float lie inside it. The 0.00001
		/// argument is handed to FloatMinMaxRule as given. The value depends on CO_OperatingMode_1
		/// and STD_LockingState_1, and a dataset affinity is set with the value 3.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_FixedValue_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new CoHART.CommunicationConfigHARTAttribute((Int16)180)
						,new CEDD.NotVisibleAttribute()
						,new C_CoDIA.ConstantHelpLinkAttribute("CO_FixedValue_1_1.html")
						,new C_CoDIA.DynamicFloatDefaultAttribute((float)(22.5))
						,new CoDOA.DynamicRangeAttribute((Single.MinValue), (Single.MaxValue))
						,new CEDD.ConstantEDDEditDisplayFormatAttribute("6.2f")
						,new CoRAD.ConstraintAttribute(typeof(CoRVE.FloatMinMaxRule), (float)(0.00001))
						,new C_CoDIA.DynamicUnitAttribute("DeviceModelResources", "_unit", "1f81a0a4-8981-0b2a-2845-14182f0b091e", "unit", "UNIT")
						,new CoRAD.DependencyAttribute(typeof(CO_FixedValue_1_GlobalDep), new string[] { "CO_OperatingMode_1", "STD_LockingState_1" })
						,new CEDD.DatasetAffinityAttribute((UInt32)3, _String_UpDownloadDatasetParameter)
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "FixedCurrent", "bffe8986-5e85-0b4a-7a6c-6b527d6c6c85", "Fixed current", "Value of fixed output current")
						,new CEDD.UserLevelAttribute(  (UInt16)1 , (UInt16)2 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the output damping mapping as a float in seconds with default 1.0 and a
		/// constant range of 0.0 to 999.9. With format 6.2f, the top value shows as 999.90. It
		/// depends on the input selector, the operating mode and the locking state. Its refresh
		/// list ties it to CO_TauDamping_1, and it is neither persisted nor visible.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_MapDamping_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new C_CoDIA.NotPersistentAttribute()
						,new CoHART.CommunicationConfigHARTAttribute((Int16)205)
						,new CEDD.NotVisibleAttribute()
						,new C_CoDIA.ConstantHelpLinkAttribute("CO_MapDamping_1_1.html")
						,new C_CoDIA.ConstantFloatDefaultAttribute((float)(1.0))
						,new CoDOA.ConstantRangeAttribute((float)(0.0), (float)(999.9))
						,new CEDD.ConstantEDDEditDisplayFormatAttribute("6.2f")
						,new C_CoDIA.ConstantUnitAttribute("DeviceModelResources", "Second_s", "5c898a67-7f7d-d0f0-ef22-0eda04031428", "s", "UNIT")
						,new CoRAD.ConstraintAttribute(typeof(CoRVE.FloatMinMaxRule), (float)(0.00001))
						,new CoRAD.DependencyAttribute(typeof(CO_MapDamping_1_GlobalDep), new string[] { "CO_InputSelector_1", "CO_OperatingMode_1", "STD_LockingState_1" })
						,new CoRAD.RefreshParametersAttribute(new string[] { "CO_MapDamping_1", "CO_TauDamping_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "DampingOutputX_1", "bef800de-bdb6-0942-6f7e-68754e4686a3", "Damping output 1", "Mapping of damping of output 1. Previously DEV_MapDampingCO1")
						,new C_CoDIA.ConstantHelpAttribute("DeviceModelResources", "DampingOutput_TT", "c4f4ecb7-d34e-325e-608b-7c4253788898", "Set reaction time for output signal to fluctuations in the measured value", "Mapping of damping of output 1. Previously DEV_MapDampingCO1")
						,new CEDD.UserLevelAttribute(  (UInt16)1 , (UInt16)2 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the measuring mode mapping, which the CO_MeasuringMode_1 array below mirrors.
		/// Both use default 33106, the CurrentMeasuringMode_ENUM16 list, the same five dependency
		/// names and the same refresh list naming both parameters. Keep the two in step when one
		/// changes. This one is marked not persistent and has no DatasetAffinityAttribute.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_MapMeasuringMode_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new C_CoDIA.NotPersistentAttribute()
						,new CoHART.CommunicationConfigHARTAttribute((Int16)206)
						,new CEDD.NotVisibleAttribute()
						,new C_CoDIA.ConstantHelpLinkAttribute("CO_MapMeasuringMode_1_1.html")
						,new C_CoDIA.ConstantU16DefaultAttribute((UInt16)(33106))
						,new CEDD.DynamicEDDEnumeratedListAttribute(typeof(CurrentMeasuringMode_ENUM16))
						,new CoRAD.ConstraintAttribute(typeof(CoEDR.EDDEnumValidationRule))
						,new CoRAD.DependencyAttribute(typeof(CO_MapMeasuringMode_1_GlobalDep), new string[] { "CO_Input04mA_1", "CO_Input20mA_1", "CO_InputSelector_1", "CO_OperatingMode_1", "STD_LockingState_1" })
						,new CoRAD.RefreshParametersAttribute(new string[] { "CO_MapMeasuringMode_1", "CO_MeasuringMode_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "MeasuringModeOutputX_1", "2f2bf604-fbc0-a3a9-ccbc-a5daadd5dafd", "Measuring mode output 1", "Mapping of measuring mode. Previously DEV_MapMeasuringModeCO1")
						,new C_CoDIA.ConstantHelpAttribute("DeviceModelResources", "MeasuringModeOutput_TT", "1aeb0b01-bae8-99bb-9ec8-e1a1e2cce9fd", "Select measuring mode for output", "Mapping of measuring mode. Previously DEV_MapMeasuringModeCO1")
						,new CEDD.UserLevelAttribute(  (UInt16)1 , (UInt16)2 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the measuring mode itself, matching the mapping above in default, enumeration,
		/// dependencies and refresh list. It differs in being persistent and in carrying a dataset
		/// affinity of 3, while its label and help text are its own.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_MeasuringMode_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new CoHART.CommunicationConfigHARTAttribute((Int16)183)
						,new CEDD.NotVisibleAttribute()
						,new C_CoDIA.ConstantHelpLinkAttribute("CO_MeasuringMode_1_1.html")
						,new C_CoDIA.ConstantU16DefaultAttribute((UInt16)(33106))
						,new CEDD.DynamicEDDEnumeratedListAttribute(typeof(CurrentMeasuringMode_ENUM16))
						,new CoRAD.ConstraintAttribute(typeof(CoEDR.EDDEnumValidationRule))
						,new CoRAD.DependencyAttribute(typeof(CO_MeasuringMode_1_GlobalDep), new string[] { "CO_Input04mA_1", "CO_Input20mA_1", "CO_InputSelector_1", "CO_OperatingMode_1", "STD_LockingState_1" })
						,new CoRAD.RefreshParametersAttribute(new string[] { "CO_MapMeasuringMode_1", "CO_MeasuringMode_1" })
						,new CEDD.DatasetAffinityAttribute((UInt32)3, _String_UpDownloadDatasetParameter)
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "MeasuringMode", "c1e3be06-f5f0-2412-615b-685989808891", "Measuring mode", "Measuring mode (standard, symmetry, pulsating flow, inverse)")
						,new C_CoDIA.ConstantHelpAttribute("DeviceModelResources", "MeasuringModeOutput_TT", "afb30dfa-eab8-77c4-ad01-d4dce1ce769b", "Select measuring mode for output", "Measuring mode (standard, symmetry, pulsating flow, inverse)")
						,new CEDD.UserLevelAttribute(  (UInt16)1 , (UInt16)2 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the output response time in seconds with display format 6.4f, four decimals
		/// against the 6.2f of the other floats here. Its dependencies are only the input selector
		/// and the operating mode, without STD_LockingState_1. It is marked not persistent, not
		/// visible and read-write with the flag pair true, false.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_OverallSignalDamping_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new C_CoDIA.NotPersistentAttribute()
						,new CoEDD.DeviceReadableWritableAttribute((bool)(true), (bool)(false))
						,new CoHART.CommunicationConfigHARTAttribute((Int16)203)
						,new CEDD.NotVisibleAttribute()
						,new C_CoDIA.ConstantHelpLinkAttribute("CO_OverallSignalDamping_1_1.html")
						,new CEDD.ConstantEDDEditDisplayFormatAttribute("6.4f")
						,new C_CoDIA.ConstantUnitAttribute("DeviceModelResources", "Second_s", "57899997-8c4e-325e-62a0-717063336f85", "s", "UNIT")
						,new CoRAD.ConstraintAttribute(typeof(CoRVE.FloatMinMaxRule), (float)(0.00001))
						,new CoRAD.DependencyAttribute(typeof(CO_OverallSignalDamping_1_GlobalDep), new string[] { "CO_InputSelector_1", "CO_OperatingMode_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "ResponseTime", "8ae3fe06-fd01-7ca7-c3e9-eacf7c56418a", "Response time", "no description available")
						,new C_CoDIA.ConstantHelpAttribute("DeviceModelResources", "ResponseTime_TT", "aff30d03-fac1-97b2-cb0e-d6cfb7876f64", "Specifies how quickly the output reaches the measured value change of 63 % of 100 % of the measured value change", "no description available")
						,new CEDD.UserLevelValidityAttribute((UInt16)(1))
					};
			return attrs;
		}

		/// <summary>
		/// Describes the output start-up mode as a UInt16 chosen from the constant
		/// PowerOnMode_ENUM16 list with default 32972. It depends on the operating mode and the
		/// locking state. Together with the fixed current and the measuring mode, it is one of only
		/// three parameters in this file with a dataset affinity of 3.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_PowerOnMode_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new CoHART.CommunicationConfigHARTAttribute((Int16)195)
						,new CEDD.NotVisibleAttribute()
						,new C_CoDIA.ConstantHelpLinkAttribute("")
						,new C_CoDIA.ConstantU16DefaultAttribute((UInt16)(32972))
						,new CEDD.ConstantEDDEnumeratedListAttribute(typeof(PowerOnMode_ENUM16))
						,new CoRAD.ConstraintAttribute(typeof(CoEDR.EDDEnumValidationRule))
						,new CoRAD.DependencyAttribute(typeof(CO_PowerOnMode_1_GlobalDep), new string[] { "CO_OperatingMode_1", "STD_LockingState_1" })
						,new CEDD.DatasetAffinityAttribute((UInt32)3, _String_UpDownloadDatasetParameter)
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "StartUpMode", "96e9888c-8c57-2434-7672-7f825d78409c", "Start-up mode", "Output current during power-on (min, max, custom)")
						,new CEDD.UserLevelAttribute(  (UInt16)1 , (UInt16)2 )
					};
			return attrs;
		}

		/// <summary>
		/// Describes the pulsating flow memory reset as a UInt16 chosen from NoYes_ENUM16 with
		/// default 32979. Its DependencyAttribute is built without a name array, unlike every other
		/// dependency in this file. Its refresh list leaves out the reset parameter and names the
		/// pulsating flow memory and its two timeout counters, so a write here is tied to those
		/// three being read again.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] CO_PulsatingFlowMemoryReset_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
				{
					new CoHART.CommunicationConfigHARTAttribute((Int16)200)
						,new C_CoDIA.ConstantHelpLinkAttribute("")
						,new C_CoDIA.ConstantU16DefaultAttribute((UInt16)(32979))
						,new CEDD.ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16))
						,new CoRAD.ConstraintAttribute(typeof(CoEDR.EDDEnumValidationRule))
						,new CoRAD.DependencyAttribute(typeof(CO_PulsatingFlowMemoryReset_1_GlobalDep))
						,new CoRAD.RefreshParametersAttribute(new string[] { "CO_PulsatingFlowMemory_1", "CO_PulsatingFlowTimeoutMemory_1", "CO_PulsatingFlowTimeoutZeroFlow_1" })
						,new C_CoDIA.ConstantLabelAttribute("DeviceModelResources", "Reset", "c7db9bf2-ee03-85ab-e380-857c685c8b8d", "Reset", "Reset overflow buffer and associated timeout counters for PulsatingFlow")
						,new CEDD.UserLevelAttribute(  (UInt16)3 )
					};
			return attrs;
		}
	}
}
