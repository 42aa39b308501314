/*
 * Holds part of a dataset parameter container: typed data object fields, plus private static
 * methods that each build the decorator attribute array for one device parameter. Each array gives
 * the parameter's HART communication number, help link, and optionally a default, range, display
 * format, unit, validation constraint, label resource and user level. Dependency and refresh
 * attributes name other parameters by string, and those strings match the field names declared at
 * the top of this class. Because these links are by text, a renamed field must also be renamed
 * inside every attribute that lists it.
 */
using System;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Persistency;
using CoDIA.Extension.Frameworks.DataObjects.Devices.DeviceModels;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DeviceModels.EDDDeviceModels;
using CoDIA.Extension.Frameworks.EDDDataObjects.ProtocolSpecific.Hart.RulesAndDependencies.Dependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Components.DeviceCommunication.DeviceCommunicationBuilder.Interfaces;
using CoDIA.Components.Services.ServiceProvider.Interfaces;
using CoDIA.Extension.Interfaces.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.Dependencies;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Components.EDD.EDDBuilder.Interfaces;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B

{
	/// <summary>
	/// Type definition of the dataset parameter.
	/// </summary>
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Listed, together with the locking state, in the dependency attributes of the temperature
		/// sensor type and the reset min/max parameters.
		/// </summary>
		public EDDI32DataObject LocalUserLevel;
		/// <summary>
		/// Named only in the dependency attribute of the empty pipe detection switch point.
		/// </summary>
		public EDDEnumerated16DataObject FLOW_MeasVarMonitoringSelector_1;
		/// <summary>
		/// This field and the five below are the records that the reset parameter's
		/// RefreshParametersAttribute lists by name, together with the reset parameter itself.
		/// </summary>
		public EDDFloatDataObject MID_MediumTemperatureMax_1;
		public EDDFloatDataObject MID_ElecTempMax_1;
		public EDDEnumerated16DataObject MID_TemperatureSensorType_1;
		public EDDEnumerated16DataObject MID_ResetMinMaxRecords_1;
		public EDDFloatDataObject MID_MediumTemperatureMin_1;
		public EDDFloatDataObject MID_ElecTempMin_1;
		/// <summary>
		/// Appears in every dependency attribute in this part except the one for medium
		/// temperature, so most parameters here list the locking state as a dependency.
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;
		/// <summary>
		/// Named in the dependencies of both medium temperature and its minimum value record.
		/// </summary>
		public EDDEnumerated16DataObject SU_Temperature_1;
		/// <summary>
		/// Passed with 3 to the DatasetAffinityAttribute of the empty pipe detection switch point,
		/// the one method here that uses it.
		/// </summary>
		private static readonly string _String_UpDownloadDatasetParameter = "DeviceCommunication.DeviceCommunicationBuilder.IDataSetAdapter_Parameters";

		#region Offs. high E1
		/// <summary>
		/// Gives a fixed volt unit, a symmetric range of -3E+38 to 3E+38 and a single dependency on
		/// the locking state. Unlike its low-electrode counterpart it has no
		/// NotPersistentAttribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_OffsetHighElectrode1_1_Attrs()
		{
			// Every call builds a new array, so a caller that changes the returned array does not
			// change what later calls return.
			return	new DataObjectDecoratorAttributeBase[]
			{
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 821 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstantRangeAttribute(-3E+38f,3E+38f),
				new  ConstantEDDEditDisplayFormatAttribute( "6.4f" ),
				new ConstantUnitAttribute( "DeviceModelResources", "Volt_V", "ad89937b-8c79-2e4a-747f-6862475a4966", "V", "UNIT" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new DependencyAttribute( typeof(MID_OffsetHighElectrode1_1_GlobalDep), "STD_LockingState_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "UniversalFiller_Offs. high E1", "eb23605f-5c26-c61a-2666-0bea20d7cdd6", "Offs. high E1", "no description available" ),
				new  UserLevelAttribute( 4 ),
			};
		}
		#endregion

		#region Temperature sensor type
		/// <summary>
		/// The default is given as an unsigned 16-bit enumeration value. The allowed entries come
		/// from TemperaturSensorType_ENUM16, and EDDEnumValidationRule checks them. The minimum
		/// value record lists this field in its own dependency attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_TemperatureSensorType_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute( 808 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstantU16DefaultAttribute(32979),
				new DynamicEDDEnumeratedListAttribute(typeof(TemperaturSensorType_ENUM16)),
				new ConstraintAttribute( typeof(EDDEnumValidationRule) ),
				new DependencyAttribute( typeof(MID_TemperatureSensorType_1_GlobalDep), "LocalUserLevel", "STD_LockingState_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "TemperatureSensorType", "ea586053-795a-febb-bb04-d9c2eec9d3fe", "Temperature sensor type", "Type of sensor PT100,  PT1000, etc." ),
				new UserLevelAttribute( 3, 4 ),
			};
		}
		#endregion

		#region Reset min/max values
		/// <summary>
		/// Marked not persistent and given a help page. Its refresh attribute names five
		/// parameters: the four electronics and medium temperature max/min records and this reset
		/// parameter itself.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_ResetMinMaxRecords_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new CommunicationConfigHARTAttribute( 701 ),
				new ConstantHelpLinkAttribute( "MID_ResetMinMaxRecords_1_1.html" ),
				new ConstantU16DefaultAttribute(32823),
				new DynamicEDDEnumeratedListAttribute(typeof(ResetAddMinMaxValues_ENUM16)),
				new ConstraintAttribute( typeof(EDDEnumValidationRule) ),
				new DependencyAttribute( typeof(MID_ResetMinMaxRecords_1_GlobalDep), "LocalUserLevel", "STD_LockingState_1" ),
				new RefreshParametersAttribute( "MID_ElecTempMax_1", "MID_ElecTempMin_1", "MID_MediumTemperatureMax_1", "MID_MediumTemperatureMin_1", "MID_ResetMinMaxRecords_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "ResetMinMaxValues", "b3f6d6fc-f2e1-a28b-b70b-aad0e1a1dcd1", "Reset min/max values", "Reset control parameter for min/max records." ),
				new UserLevelAttribute( 1, 2 ),
			};
		}
		#endregion

		#region  MSP Assignment Status 
		/// <summary>
		/// The only constraint is U8MinMaxRule, passed with no extra argument, whereas the float
		/// parameters here pass 1E-05 to FloatMinMaxRule. There is no label and no dependency.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_MSPStatus_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute( true, false ),
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 853 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstraintAttribute( typeof(U8MinMaxRule) ),
				new UserLevelValidityAttribute( 4 ),
			};
		}
		#endregion

		#region Assignable conductivity  
		/// <summary>
		/// The pattern ^.{0,126}$ accepts strings of 0 to 126 characters, so an empty string passes
		/// and a 127-character string fails. That limit agrees with EDDStringSizeAttribute(126),
		/// and both numbers must be changed together.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_ConductivityAssignable_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 836 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstantStringValidationRegexAttribute( "^.{0,126}$" ),
				new ConstraintAttribute( typeof(StringRegexValidationMatchRule) ),
				new EDDStringSizeAttribute( 126 ),
				new DependencyAttribute( typeof(MID_ConductivityAssignable_1_GlobalDep), "STD_LockingState_1" ),
				new UserLevelAttribute( 4 ),
			};
		}
		#endregion

		#region Medium temperature
		/// <summary>
		/// Declared device-readable with the arguments (true, false) and has a dynamic default of 0
		/// and a dynamic unit. Unlike most parameters here, it depends only on SU_Temperature_1 and
		/// not on the locking state.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_MediumTemperature_1_Attrs()
		{
			// The printf-style format "6.1f" pads to six characters with one decimal digit, so
			// 21.35 displays as "  21.4".
			return	new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute( true, false ),
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 732 ),
				new ConstantHelpLinkAttribute( "" ),
				new DynamicFloatDefaultAttribute( 0 ),
				new ConstantEDDEditDisplayFormatAttribute( "6.1f" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new DynamicUnitAttribute( "DeviceModelResources", "_unit", "80a3bfcb-9279-4627-6bab-79547c233444", "unit", "UNIT" ),
				new DependencyAttribute( typeof(MID_MediumTemperature_1_GlobalDep), "SU_Temperature_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "MediumTemperature", "9de30705-e6fd-9dbf-c105-b1cfadd0cb91", "Medium temperature", "The measured fluid temperature" ),
				new  UserLevelValidityAttribute( 5 ),
			};
		}
		#endregion

		#region CoatingErrorCode 
		/// <summary>
		/// The format "6.0f" shows no decimal digits, so a code of 3 displays as "     3". No unit
		/// or dependency is attached.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_CoatingErrorCode_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute( true, false ),
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 1029 ),
				new ConstantHelpLinkAttribute( "" ),
				new  ConstantEDDEditDisplayFormatAttribute( "6.0f" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new  ConstantLabelAttribute( "DeviceModelResources", "UniversalFiller_CoatingErrorCode", "37297774-4377-ca23-2a35-150e28a2eaf7", "CoatingErrorCode", "no description available" ),
				new UserLevelValidityAttribute( 4 ),
			};
		}
		#endregion

		#region Minimum value
		/// <summary>
		/// Marked not visible, with a dynamic default of 1000. Its dynamic range of ±3.4E+38 lies
		/// close to the largest float value. It depends on the locking state, the temperature unit
		/// selector and the sensor type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_MediumTemperatureMin_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute( 720 ),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute( "MID_MediumTemperatureMin_1_1.html" ),
				new DynamicFloatDefaultAttribute( 1000 ),
				new DynamicRangeAttribute(-3.4E+38f,3.4E+38f),
				new  ConstantEDDEditDisplayFormatAttribute( "6.1f" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new DynamicUnitAttribute( "DeviceModelResources", "_unit", "80a3bfcb-b299-545f-7a95-3c4a7d717d98", "unit", "UNIT" ),
				new DependencyAttribute( typeof(MID_MediumTemperatureMin_1_GlobalDep), "STD_LockingState_1", "SU_Temperature_1", "MID_TemperatureSensorType_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "MinimumValueX", "98c7fa06-fb06-a5bc-b2f3-bcbed5c5785d", "Minimum value", "All-time minimum value of measuring tube temperature." ),
				new UserLevelAttribute( 1, 4 ),
			};
		}
		#endregion

		#region Offs. low E1
		/// <summary>
		/// Mirrors the high-electrode offset, with the same volt unit, range and locking
		/// dependency, but is also marked not persistent.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_OffsetLowElectrode1_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 819 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstantRangeAttribute(-3E+38f,3E+38f),
				new  ConstantEDDEditDisplayFormatAttribute( "6.4f" ),
				new ConstantUnitAttribute( "DeviceModelResources", "Volt_V", "5d9970a2-8577-3f48-7174-692e752c7761", "V", "UNIT" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new DependencyAttribute( typeof(MID_OffsetLowElectrode1_1_GlobalDep), "STD_LockingState_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "UniversalFiller_Offs. low E1", "d5596b56-2d1e-1220-3df5-0000a6cdacf1", "Offs. low E1", "no description available" ),
				new UserLevelAttribute( 4 ),
			};
		}
		#endregion

		#region Gain low E2
		/// <summary>
		/// The constant default of 1 lies inside the constant range of 0 to 3E+38. No unit is
		/// attached, and the value is not persistent.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_GainLowElectrode2_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 813 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstantFloatDefaultAttribute( 1 ),
				new ConstantRangeAttribute(0,3E+38f),
				new  ConstantEDDEditDisplayFormatAttribute( "6.4f" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new DependencyAttribute( typeof(MID_GainLowElectrode2_1_GlobalDep), "STD_LockingState_1" ),
				new  ConstantLabelAttribute( "DeviceModelResources", "UniversalFiller_Gain low E2", "2f3f166b-7373-cdd5-e6f1-83bcafc28cfd", "Gain low E2", "no description available" ),
				new UserLevelAttribute( 4 ),
			};
		}
		#endregion

		#region  Switch point empty pipe detection
		/// <summary>
		/// The default of 50 lies in the middle of the 0 to 100 range, with a percent unit. This is
		/// the only method here that adds a DatasetAffinityAttribute and a ConstantHelpAttribute
		/// tooltip. It depends on the monitoring selector and the locking state.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_EPDThreshold_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute( 779 ),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute( "MID_EPDThreshold_1_1.html" ),
				new ConstantFloatDefaultAttribute( 50 ),
				new ConstantRangeAttribute(0,100),
				new  ConstantEDDEditDisplayFormatAttribute( "6.1f" ),
				new ConstantUnitAttribute( "DeviceModelResources", "Percent_%", "618a9aa2-8473-fb35-2706-eddaf6fd1624", "%", "UNIT" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new DependencyAttribute( typeof(MID_EPDThreshold_1_GlobalDep), "FLOW_MeasVarMonitoringSelector_1", "STD_LockingState_1" ),
				new DatasetAffinityAttribute( 3, _String_UpDownloadDatasetParameter ),
				new  ConstantLabelAttribute( "DeviceModelResources", "SwitchPointEPD", "b9f1fa0b-deda-720c-4673-5a505b4d7481", "Switch point empty pipe detection", "This parameter defines the hysteresis level of the EmptyPipeDetection betweeen empty and full adjust value in percent." ),
				new ConstantHelpAttribute( "DeviceModelResources", "SwitchPointEPD_TT", "bdef12e3-d4b7-5b89-a97d-574f5a666693", "Enter hysteresis in %, below this value the measuring tube will detected as empty", "This parameter defines the hysteresis level of the EmptyPipeDetection betweeen empty and full adjust value in percent." ),
				new UserLevelAttribute( 1, 2 ),
			};
		}
		#endregion

		#region AC mains synchronisation
		/// <summary>
		/// Takes its entries from ConstantEDDEnumeratedListAttribute, whereas the other
		/// enumerations here use the dynamic variant. It has a default of 576 and no dependency
		/// attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_PowerLineCurrentSync_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute( true, false ),
				new CommunicationConfigHARTAttribute( 828 ),
				new ConstantHelpLinkAttribute( "" ),
				new ConstantU16DefaultAttribute(576),
				new ConstantEDDEnumeratedListAttribute(typeof(PowerLineCurrentSync_ENUM16)),
				new ConstraintAttribute( typeof(EDDEnumValidationRule) ),
				new  ConstantLabelAttribute( "DeviceModelResources", "PowerLineSyncMode", "1239f8e1-080b-8da9-c3f9-94f8f6c1c2ab", "AC mains synchronisation", "if powerline sync mode is set to auto, this parameter shows if MID runs synchrone or asynchrone." ),
				new UserLevelValidityAttribute( 3 ),
			};
		}
		#endregion


		#region VCore 2
		/// <summary>
		/// Declared device-readable with (true, false) and formatted "6.4f", so 1.2 displays as
		/// "1.2000". It carries no label, unit or dependency.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[]  MID_VCore2_1_Attrs()
		{
			return	new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute( true, false ),
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute( 867 ),
				new ConstantHelpLinkAttribute( "" ),
				new  ConstantEDDEditDisplayFormatAttribute( "6.4f" ),
				new ConstraintAttribute( typeof(FloatMinMaxRule), (float)( 1E-05 ) ),
				new UserLevelValidityAttribute( 4 ),
			};
		}
		#endregion



	}
}
