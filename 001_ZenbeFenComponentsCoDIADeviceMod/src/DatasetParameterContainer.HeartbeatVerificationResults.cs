/*
 * Declares the heartbeat verification parameters of this device model as public data-object
 * fields, together with related pulse/frequency, locking and software-option parameters. Each
 * private static _Attrs method builds a new array of decorator attributes for one parameter. The
 * array sets the parameter's HART communication number, read/write flags, visibility, default,
 * validation constraint, label resource and user level. Dependency and refresh attributes link
 * parameters to each other by string name, and those strings must match the field names declared
 * here exactly. HBT_PerformVerification_1 connects the most parameters: it depends on the
 * selectors, locking and status fields, and its refresh list covers the result fields.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using System;

	using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;

	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Unsigned 32-bit value listed as a dependency input of HBT_PerformVerification_1 with the
		/// three PFS selectors, so changing any of the four feeds the same dependency class.
		/// </summary>
		public EDDU32DataObject PulseFrequencyState_ActInstance;

		/// <summary>
		/// Named in the refresh list of HBT_PerformVerification_1, so it is re-read together with
		/// the verification results.
		/// </summary>
		public EDDU8DataObject Dev_Progress_1;

		public EDDEnumerated16DataObject HBT_VerificationInputOutputResult_1;

		/// <summary>
		/// Dependency input for HBT_PerformVerification_1, HBT_SetValueOut_1 and
		/// HBT_ExternalReference1Actual_1; renaming it requires updating all three string lists.
		/// </summary>
		public EDDEnumerated16DataObject HBT_VerificationMode_1;

		public EDDU16DataObject HBT_VerificationCounter_1;

		public EDDStringASCIIDataObject HBT_VerificationDateTime_1;

		public EDDEnumerated16DataObject HBT_PerformVerification_1;

		/// <summary>
		/// Dependency input of three parameters and also in the refresh list of
		/// HBT_PerformVerification_1.
		/// </summary>
		public EDDEnumerated16DataObject HBT_VerificationStatus_1;

		public EDDStringASCIIDataObject HBT_OperationHours_1;

		public EDDEnumerated16DataObject HBT_VerificationSensElectronicResult_1;

		public EDDEnumerated16DataObject HBT_VerificationSensorResult_1;

		/// <summary>
		/// Every dependency on this page that lists only one input lists this field: counter,
		/// date/time, operation hours and both partial results.
		/// </summary>
		public EDDEnumerated16DataObject HBT_VerificationOverallResult_1;

		public EDDEnumerated16DataObject PFS_PulseInputSelector_1;

		public EDDEnumerated16DataObject PFS_OperatingMode_1;

		public EDDEnumerated16DataObject PFS_FrequencyInputSelector_1;

		/// <summary>
		/// Bit-enumerated, so its value is a set of flags rather than a single choice; used as a
		/// dependency input by HBT_PerformVerification_1, HBT_RecordFactoryWater_1 and
		/// HBT_ExternalReference1Actual_1.
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;

		/// <summary>
		/// 32-bit flag set that HBT_PerformVerification_1, HBT_SetValueOut_1 and
		/// HBT_ExternalReference1Actual_1 take as a dependency input.
		/// </summary>
		public EDDBitEnumerated32DataObject STD_SWOptionActiveOverview_1;

		/// <summary>
		/// Hidden unsigned 16-bit counter checked by U16MinMaxRule; its dependency class is
		/// re-evaluated from HBT_VerificationOverallResult_1 alone.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_VerificationCounter_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)946),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("HBT_VerificationCounter_1_1.html"),
				new ConstraintAttribute(typeof(U16MinMaxRule)),
				new DependencyAttribute(typeof(HBT_VerificationCounter_1_GlobalDep), new String[]{"HBT_VerificationOverallResult_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "VerificationID", "9edb0bf9-03fd-70a4-e0f7-d7cfd0a23b87", "Verification ID", "no description available"),
				new UserLevelValidityAttribute((Byte)2),
			};
		}

		/// <summary>
		/// Uses a fixed unit resource and a display format with one decimal place ("6.1f"). It has
		/// no DependencyAttribute, so no parameter listed in this file triggers a re-evaluation of
		/// it.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_MonitoringNoise_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)961),
				new ConstantHelpLinkAttribute("HBT_MonitoringNoise_1_1.html"),
				new ConstantEDDEditDisplayFormatAttribute("6.1f"),
				new ConstantUnitAttribute("DeviceModelResources", "microVolt_µV", "57909284-8f78-374b-613f-6c25620a1331", "µV", "UNIT"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), (System.Single)0.00001f),
				new ConstantLabelAttribute("DeviceModelResources", "Noise", "bc7e928e-7b95-3347-5c7f-1c655f6e81a1", "Noise", "no description available"),
				new UserLevelValidityAttribute((Byte)2),
			};
		}

		/// <summary>
		/// The length limit appears twice: the regex allows 0 to 20 characters and EDDStringSize is
		/// 20. Change both together, or values the size permits would fail
		/// StringRegexValidationMatchRule. The default "0" has one character and fits the limit.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_VerificationDateTime_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)947),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("HBT_VerificationDateTime_1_1.html"),
				new ConstantStringDefaultAttribute("0"),
				new ConstantStringValidationRegexAttribute("^.{0,20}$"),
				new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				new EDDStringSizeAttribute((System.Int32)20),
				new DependencyAttribute(typeof(HBT_VerificationDateTime_1_GlobalDep), new String[]{"HBT_VerificationOverallResult_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "DateTime", "a7baf905-02e8-77a2-d085-486582646959", "Date/time", "no description available"),
				new UserLevelValidityAttribute((Byte)2),
			};
		}

		/// <summary>
		/// Has no DeviceReadableWritableAttribute and is the only enumeration here whose list is
		/// dynamic. Its dependency reads eight parameters. The RefreshParametersAttribute pairs the
		/// value 3000 with ten parameter names, one of which is this parameter itself, so the
		/// status, progress and results are all refreshed together.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_PerformVerification_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new CommunicationConfigHARTAttribute((System.Int16)960),
				new ConstantHelpLinkAttribute("HBT_PerformVerification_1_1.html"),
				new ConstantU16DefaultAttribute((System.UInt16)32823),
				new DynamicEDDEnumeratedListAttribute(typeof(PerformVerification_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(HBT_PerformVerification_1_GlobalDep), new String[]{"PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1", "PulseFrequencyState_ActInstance", "PFS_PulseInputSelector_1", "STD_LockingState_1", "STD_SWOptionActiveOverview_1", "HBT_VerificationMode_1", "HBT_VerificationStatus_1"}),
				new RefreshParametersAttribute((Int32)3000, new String[]{"HBT_OperationHours_1", "HBT_PerformVerification_1", "Dev_Progress_1", "HBT_VerificationCounter_1", "HBT_VerificationDateTime_1", "HBT_VerificationInputOutputResult_1", "HBT_VerificationOverallResult_1", "HBT_VerificationSensElectronicResult_1", "HBT_VerificationSensorResult_1", "HBT_VerificationStatus_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "StartVerification", "14dfea0c-0be2-98a9-c1fa-c0cee4cfad00", "Start verification", "no description available"),
				new UserLevelAttribute((Byte)2),
			};
		}

		/// <summary>
		/// Passes an extra true flag to CommunicationConfigHARTAttribute, as only
		/// HBT_VerificationOverallResult_1 also does. It has no DependencyAttribute and a validity
		/// level of 1, lower than the level 2 used by the result parameters.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_VerificationStatus_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)967, (System.Boolean)true),
				new ConstantHelpLinkAttribute("HBT_VerificationStatus_1_1.html"),
				new ConstantU16DefaultAttribute((System.UInt16)33245),
				new ConstantEDDEnumeratedListAttribute(typeof(ExecutionStatus_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new ConstantLabelAttribute("DeviceModelResources", "Status", "bcd70d06-1094-1d48-5894-696f7430697b", "Status", "no description available"),
				new UserLevelValidityAttribute((Byte)1),
			};
		}

		/// <summary>
		/// The help link is an empty string and the parameter is marked not printable. User level 4
		/// and a dependency on STD_LockingState_1 only set it apart from the verification start
		/// parameter, with which it shares the same enumeration default.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_RecordFactoryWater_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute((System.Int16)955),
				new ConstantHelpLinkAttribute(""),
				new ConstantU16DefaultAttribute((System.UInt16)32823),
				new ConstantEDDEnumeratedListAttribute(typeof(CancelStart_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(HBT_RecordFactoryWater_1_GlobalDep), new String[]{"STD_LockingState_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "RecordFactoryWater", "03d9f60e-01de-a48e-cc04-c7e7bc97e9da", "Record factory water", "no description available"),
				new UserLevelAttribute((Byte)4),
			};
		}

		/// <summary>
		/// Default and unit are both Dynamic attributes, unlike the Constant ones used elsewhere,
		/// so both can vary at run time; the display format shows four decimals. It depends on
		/// HBT_PerformVerification_1 as well as on the status, mode and option fields.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_SetValueOut_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)1041),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("HBT_SetValueOut_1_1.html"),
				new DynamicFloatDefaultAttribute((System.Single)0.0000f),
				new ConstantEDDEditDisplayFormatAttribute("6.4f"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), (System.Single)0.00001f),
				new DynamicUnitAttribute("DeviceModelResources", "_unit", "4d538aab-8e83-5b26-1942-2a2c28051933", "unit", "UNIT"),
				new DependencyAttribute(typeof(HBT_SetValueOut_1_GlobalDep), new String[]{"HBT_PerformVerification_1", "STD_SWOptionActiveOverview_1", "HBT_VerificationMode_1", "HBT_VerificationStatus_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "OutputValue", "c6efd89c-a185-fa33-4695-656c8c605b8c", "Output values", "Set value (external verification)"),
				new UserLevelValidityAttribute((Byte)1),
			};
		}

		/// <summary>
		/// The regex limit of 14 characters and EDDStringSize 14 must stay equal for the same
		/// reason as the date/time field, and the blank default must stay within that length. This
		/// is the only parameter here with a ConstantHelpAttribute, a tooltip entry alongside the
		/// label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_OperationHours_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)948),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("HBT_OperationHours_1_1.html"),
				new ConstantStringDefaultAttribute("              "),
				new ConstantStringValidationRegexAttribute("^.{0,14}$"),
				new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				new EDDStringSizeAttribute((System.Int32)14),
				new DependencyAttribute(typeof(HBT_OperationHours_1_GlobalDep), new String[]{"HBT_VerificationOverallResult_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "OperatingTime", "c2ed01d6-f005-a9ac-5651-4c56786d7794", "Operating time", "Betriebsstundenzähler"),
				new ConstantHelpAttribute("DeviceModelResources", "OperatingTime_TT", "b9f5ddf5-feee-9ca4-87c3-5d6c7a69799c", "Indicates how long the device has been in operation", "Betriebsstundenzähler"),
				new UserLevelValidityAttribute((Byte)1),
			};
		}

		/// <summary>
		/// The range runs from -3E+38 to 3E+38, close to the full float range (about ±3.4E+38), so
		/// it rejects only extreme values. It also carries a fixed default of 2.5, a volt unit and
		/// user level 5, the highest user level in this file.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_ExternalReference1Actual_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute((System.Int16)992),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstantFloatDefaultAttribute((System.Single)2.5000f),
				new ConstantRangeAttribute((System.Single)(-3E+38f), (System.Single)(3E+38f)),
				new ConstantEDDEditDisplayFormatAttribute("6.4f"),
				new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "c6d3c1fb-db81-2954-656b-474c6b7c8781", "V", "UNIT"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), (System.Single)0.00001f),
				new DependencyAttribute(typeof(HBT_ExternalReference1Actual_1_GlobalDep), new String[]{"STD_LockingState_1", "STD_SWOptionActiveOverview_1", "HBT_VerificationMode_1", "HBT_VerificationStatus_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "ExternalReferenceVoltageX_1", "0d603b2c-5636-0b1d-376a-18092a094f3a", "External reference voltage 1", "no description available"),
				new UserLevelAttribute((Byte)5),
			};
		}

		/// <summary>
		/// Shares its default value and VerificationResult_ENUM16 list with the sensor and overall
		/// results, so all three start from the same enumeration entry.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_VerificationSensElectronicResult_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)950),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("HBT_VerificationSensElectronicResult_1_1.html"),
				new ConstantU16DefaultAttribute((System.UInt16)33161),
				new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(HBT_VerificationSensElectronicResult_1_GlobalDep), new String[]{"HBT_VerificationOverallResult_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "SensorElectronicModule", "a0c0d939-5b5f-f323-4477-07033d03536d", "Sensor electronic module", "no description available"),
				new UserLevelValidityAttribute((Byte)2),
			};
		}

		/// <summary>
		/// Identical in structure to the sensor-electronic result except for its HART number (949
		/// rather than 950) and its label; keep the two consistent when changing either one.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_VerificationSensorResult_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)949),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("HBT_VerificationSensorResult_1_1.html"),
				new ConstantU16DefaultAttribute((System.UInt16)33161),
				new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(HBT_VerificationSensorResult_1_GlobalDep), new String[]{"HBT_VerificationOverallResult_1"}),
				new ConstantLabelAttribute("DeviceModelResources", "Sensor", "b4eaf7c1-fbe7-82a7-d803-d56e67647d9d", "Sensor", "no description available"),
				new UserLevelValidityAttribute((Byte)2),
			};
		}

		/// <summary>
		/// This is the source parameter that five other dependencies read. It has no
		/// DependencyAttribute of its own, and its CommunicationConfigHARTAttribute carries the
		/// extra true flag that it shares with the status parameter.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_VerificationOverallResult_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute((bool)true, (bool)false),
				new CommunicationConfigHARTAttribute((System.Int16)945, (System.Boolean)true),
				new ConstantHelpLinkAttribute("HBT_VerificationOverallResult_1_1.html"),
				new ConstantU16DefaultAttribute((System.UInt16)33161),
				new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "334f81ef-cdf3-68c0-c105-b6d4eda3d40f", "Overall result", "no description available"),
				new UserLevelValidityAttribute((Byte)2),
			};
		}
	}
}
