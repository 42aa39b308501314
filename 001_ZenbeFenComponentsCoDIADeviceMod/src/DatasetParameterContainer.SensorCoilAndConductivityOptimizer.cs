/*
 * Declares the public data-object fields of a partial container class, plus private static
 * factories that each build the ordered array of decorator attributes for one device parameter.
 * The attributes cover the HART number, help link, default, range, display format, unit,
 * validation rule, label and user level. Several factories also add a dependency attribute, and
 * two add a refresh attribute. These attributes name other parameters by string, and those strings
 * match the fields declared here; the compiler does not check them, so renaming a field means
 * editing every string that names it. Each factory builds a new array on every call and writes no
 * shared state.
 */
using System;

using ZenbeFen.Components.CoDIA.DeviceModelRoot.Meta_DeviceApplication_Enumerations;
using ZenbeFen.Components.CoDIA.DeviceModelRoot.Meta_DataObject_Enumerations;
using ZenbeFen.Components.CoDIA.DeviceModelRoot;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// Contains parameters that take part of the dataset used to download parameters to the device and to upload parameters from the device.
	/// Note that also other parameters might exist that take part of a given dataset.
	/// </summary>
	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase 
	{
		/// <summary>
		/// Enumerated 16-bit selector. Its name appears as a string in the dependency lists of the
		/// empty-pipe adjust value and the adjust state, so both lists must follow any rename.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject FLOW_MeasVarMonitoringSelector_1;
		/// <summary>
		/// First of the four names in the refresh lists built for the empty-pipe adjust value and
		/// the adjust state. Those lists name it only as text.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject MID_EPDAdjustControl_1;
		/// <summary>
		/// Float adjust value that is part of the same four-name refresh group as the adjust
		/// control, adjust state and empty adjust value.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject MID_EPDFullAdjustValue_1;
		/// <summary>
		/// Float field whose attribute array comes from MID_EPDEmptyAdjustValue_1_Attrs. The
		/// refresh list in that method names this same field among its four entries.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject MID_EPDEmptyAdjustValue_1;
		/// <summary>
		/// Enumerated field whose attributes come from MID_EPDAdjustState_1_Attrs, where its values
		/// are listed by StateMachineStates_ENUM16.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject MID_EPDAdjustState_1;
		/// <summary>
		/// Bit-enumerated 16-bit field named in the dependency lists of five factories: coil adjust
		/// value, demo mode, DAC voltage, empty-pipe adjust value and integration time.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDBitEnumerated16DataObject STD_LockingState_1;
		/// <summary>
		/// This field and the eight SU_ fields after it are exactly the nine names in the
		/// dependency list of MID_RawVolumeFlow_1_Attrs. That list is in alphabetical order, which
		/// differs from the declaration order here.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerSecondFactor_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerHourFactor_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerMinuteOffset_1;
		/// <summary>
		/// The only enumerated field among the nine SU_ fields; the other eight are floats. It is
		/// the last entry in the raw volume flow dependency list.
		/// </summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject SU_VolumeFlow_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerMinuteFactor_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerDayOffset_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerDayFactor_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerSecondOffset_1;
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject SU_UserVolumeFlowPerHourOffset_1;

		/// <summary>
		/// Builds nine attributes in slots 0 to 8, with the dependency on STD_LockingState_1 in
		/// slot 6. The array length and the slot numbers must agree. Adding an attribute means
		/// raising the length and renumbering every later slot; otherwise the write throws
		/// IndexOutOfRangeException, or a slot that is never filled is left null.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CoilAdjustValue_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute();
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  // The HART number is cast to short and passed as is; each factory in this file uses a different
  // number.
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 823);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  // The bounds 0 and 65535 span every ushort value. They pair with the U16MinMaxRule constraint in
  // the next slot.
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((ushort) 0, (ushort) 65535);
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.U16MinMaxRule));
  // dependencyTarget refers to the same array, not a copy, so the write through it below fills
  // slot 6 of the array that is returned.
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  int dependencyIndex = 6;
  // Taking the TypeHandle and turning it back with Type.GetTypeFromHandle yields the same Type as
  // typeof(MID_CoilAdjustValue_1_GlobalDep), so the attribute receives that type.
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_CoilAdjustValue_1_GlobalDep).TypeHandle;
  string[] dependencyNames = new string[1];
  int nameIndex0 = 0;
  // A plain string: a misspelt or stale field name still compiles.
  dependencyNames[nameIndex0] = "STD_LockingState_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  // The resource key here is the visible text with a UniversalFiller_ prefix. The demo mode, DAC
  // voltage, optimizer, conductivity Q and coil current labels follow the same pattern.
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Coil adj. value", "d45e6f67-1eed-1b1e-255a-e9c4a4dfb706", "Coil adj. value", "production hardware adjust for coil current");
  // The last slot is index 8, which is the array length minus one, so every slot is filled.
  dataObjectDecoratorAttributeBaseArray[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Describes an enumerated yes/no parameter. It carries no NotPersistentAttribute, so its
		/// HART number sits in slot 1 rather than slot 2, while the dependency still lands in slot
		/// 6 and the array length stays nine.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_DemoModeActive_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 874);
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  // The default is given as a raw 16-bit value. Whether it matches a NoYes_ENUM16 entry depends on
  // that enum, not on this method.
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((ushort) 32979);
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof (NoYes_ENUM16));
  // The enumerated list in the slot before supplies the allowed values that this validation rule
  // type is paired with.
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  // Slot 6 must sit between the constraint in slot 5 and the label in slot 7; changing the earlier
  // slot count means changing this number too.
  int dependencyIndex = 6;
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_DemoModeActive_1_GlobalDep).TypeHandle;
  string[] dependencyNames = new string[1];
  int nameIndex0 = 0;
  dependencyNames[nameIndex0] = "STD_LockingState_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DemoModeActive", "2b522c38-4b6d-1b23-11c3-a095e3dbd6e0", "DemoModeActive", "Switches the simulated measuring values on and off");
  dataObjectDecoratorAttributeBaseArray[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Ten attributes. Compared with the coil adjust array, this one adds a display format and
		/// a unit, which pushes the dependency to slot 7 and the user level to slot 9.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_DACVoltage_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 851);
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  // Float bounds of minus and plus 3e38. These lie inside the float range, whose maximum is about
  // 3.4e38.
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-3e+38f, 3e+38f);
  // printf-style format with a minimum width of 6 and four decimals. For example, 1.5 is shown as
  // "1.5000" and 0.25 as "0.2500".
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Volt_V", "4f899095-5173-21d5-0205-ded9f8051033", "V", "UNIT");
  // FloatMinMaxRule with the extra 1E-05f argument. Every float parameter in this file uses the
  // same pair.
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  int dependencyIndex = 7;
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_DACVoltage_1_GlobalDep).TypeHandle;
  string[] dependencyNames = new string[1];
  int nameIndex0 = 0;
  dependencyNames[nameIndex0] = "STD_LockingState_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  dataObjectDecoratorAttributeBaseArray[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Set DAC Voltage", "0f4c6c5a-592f-8d83-bafd-788199a294ed", "Set DAC Voltage", "parameter to set a DAC voltage in adjust mode");
  dataObjectDecoratorAttributeBaseArray[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Eight attributes with no range, unit or dependency. It opens with
		/// DeviceReadableWritableAttribute(true, false) and ends with UserLevelValidityAttribute(4)
		/// instead of UserLevelAttribute; the model-evals factory has the same shape.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_ConductivityOptimizerResidual_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[8];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 730);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Optimizer Residual", "acb8e25b-d2d2-6a79-63bd-54ba693f5e50", "Optimizer Residual", "Testpoint for conductivity analysis function");
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// The largest array, with thirteen slots. It adds a refresh attribute in slot 9 and a
		/// dataset affinity in slot 10 after the two-name dependency in slot 8. Its first attribute
		/// is the HART number, and NotVisibleAttribute sits in slot 1.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_EPDEmptyAdjustValue_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[13];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 777);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_EPDEmptyAdjustValue_1_1.html");
  // The default of 1E+06 lies inside the range of 0 to 3.4E+38 set in the next slot. With the
  // "6.0f" format it displays as "1000000", because a printf width is a minimum, so the seven
  // digits are not cut.
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1E+06f);
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0.0f, 3.4E+38f);
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.0f");
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "cfd08fa0-9587-3f2c-6372-634047347382", "Ohm", "UNIT");
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  // Slot 8 follows the constraint in slot 7. Both names depended on are fields of this class and
  // are listed alphabetically.
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  int dependencyIndex = 8;
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_EPDEmptyAdjustValue_1_GlobalDep).TypeHandle;
  // Array length 2 matches the two names written at indices 0 and 1.
  string[] dependencyNames = new string[2];
  int nameIndex0 = 0;
  dependencyNames[nameIndex0] = "FLOW_MeasVarMonitoringSelector_1";
  int nameIndex1 = 1;
  dependencyNames[nameIndex1] = "STD_LockingState_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  // A second alias of the same array, used to fill slot 9.
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] refreshTarget = dataObjectDecoratorAttributeBaseArray;
  int refreshIndex = 9;
  // The period is passed unchanged to RefreshParametersAttribute; its unit is defined by that
  // attribute.
  int refreshPeriod = 1000;
  // Four names covering the whole empty-pipe adjust group, including this parameter itself. The
  // identical list is built in MID_EPDAdjustState_1_Attrs, so a change to the group has to be made
  // in both places.
  string[] refreshNames = new string[4];
  int refreshIndex0 = 0;
  refreshNames[refreshIndex0] = "MID_EPDAdjustControl_1";
  int refreshIndex1 = 1;
  refreshNames[refreshIndex1] = "MID_EPDAdjustState_1";
  int refreshIndex2 = 2;
  refreshNames[refreshIndex2] = "MID_EPDEmptyAdjustValue_1";
  int refreshIndex3 = 3;
  refreshNames[refreshIndex3] = "MID_EPDFullAdjustValue_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute refreshParametersAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(refreshPeriod, refreshNames);
  refreshTarget[refreshIndex] = refreshParametersAttribute;
  // The only factory in this file that adds a dataset affinity. It passes 3 together with the
  // class member _String_UpDownloadDatasetParameter.
  dataObjectDecoratorAttributeBaseArray[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
  dataObjectDecoratorAttributeBaseArray[11] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "EmptyPipeAdjustValue", "00684b65-11eb-abbf-a2c2-b3c6c1adb6e4", "Empty pipe adjust value", "Adjust value for the EmptyPipeDetection with empty pipe. Value if possible in Ohm");
  // The two-argument form of the user level, with arguments 1 and 3. The integration time factory
  // passes the same values, written as 1U and 3.
  dataObjectDecoratorAttributeBaseArray[12] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 3);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Ten attributes. The default is 20, inside the 1 to 65 range, and the unit is
		/// milliseconds. The dependency on STD_LockingState_1 is in slot 7.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_IntegrationTime_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 711);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_IntegrationTime_1_1.html");
  // With the "6.1f" format two slots below, this default of 20 displays as "20.0", left-padded
  // with two spaces to width 6.
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(20f);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(1f, 65f);
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.1f");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "628b9aa4-747d-383b-613b-6b787bfc1620", "ms", "UNIT");
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  int dependencyIndex = 7;
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_IntegrationTime_1_GlobalDep).TypeHandle;
  string[] dependencyNames = new string[1];
  int nameIndex0 = 0;
  dependencyNames[nameIndex0] = "STD_LockingState_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  dataObjectDecoratorAttributeBaseArray[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "IntegrationTime", "adfbee0b-05e9-a69c-b5ec-7d6460697f96", "Integration time", "Integration time");
  // 1U is an unsigned literal. Which constructor overload it selects depends on
  // UserLevelAttribute, but the value passed is 1 in either case.
  dataObjectDecoratorAttributeBaseArray[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1U, 3);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Eight attributes with no dependency and no NotPrintableAttribute. The unit is volts and
		/// the last slot is UserLevelValidityAttribute(3).
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CurrentElectrode2Potential_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[8];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 833);
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Volt_V", "9ceffcf8-c5e5-903a-6736-6378896080a7", "V", "UNIT");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentElectrodeXPotential_2", "9f86986b-5f30-06e5-1167-f92761651d69", "Current potential electrode 2", "This value is the voltage of a single measuring electrode referred to the reference electrode of the magmeter sensor. It is the value at the present moment in time.");
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(3);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Twelve attributes for an enumerated parameter. Like the empty-pipe adjust value, it has
		/// a dependency in slot 8 and a four-name refresh in slot 9. Its dependency names only
		/// FLOW_MeasVarMonitoringSelector_1, not STD_LockingState_1.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_EPDAdjustState_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[12];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute();
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 807);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_EPDAdjustState_1_1.html");
  // A raw 16-bit default. Whether it matches an entry of StateMachineStates_ENUM16 depends on that
  // enum, not on this method.
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((ushort) 32995);
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof (StateMachineStates_ENUM16));
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  int dependencyIndex = 8;
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_EPDAdjustState_1_GlobalDep).TypeHandle;
  // The single-name dependency array has length 1, and the name is written at index 0.
  string[] dependencyNames = new string[1];
  int nameIndex0 = 0;
  dependencyNames[nameIndex0] = "FLOW_MeasVarMonitoringSelector_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] refreshTarget = dataObjectDecoratorAttributeBaseArray;
  int refreshIndex = 9;
  int refreshPeriod = 1000;
  // The same four names in the same order as the empty-pipe adjust value's refresh list; keep both
  // in step.
  string[] refreshNames = new string[4];
  int refreshIndex0 = 0;
  refreshNames[refreshIndex0] = "MID_EPDAdjustControl_1";
  int refreshIndex1 = 1;
  refreshNames[refreshIndex1] = "MID_EPDAdjustState_1";
  int refreshIndex2 = 2;
  refreshNames[refreshIndex2] = "MID_EPDEmptyAdjustValue_1";
  int refreshIndex3 = 3;
  refreshNames[refreshIndex3] = "MID_EPDFullAdjustValue_1";
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute refreshParametersAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(refreshPeriod, refreshNames);
  refreshTarget[refreshIndex] = refreshParametersAttribute;
  // The resource key and the visible text are both "Progress", without the UniversalFiller_ prefix
  // used by several other labels.
  dataObjectDecoratorAttributeBaseArray[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Progress", "bffb0c7a-a187-4340-4651-423759466f9b", "Progress", "no description available");
  dataObjectDecoratorAttributeBaseArray[11] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Same layout as the optimizer residual factory, plus a unit attribute in slot 5. This
		/// gives nine slots, with the label in 7 and the user-level validity in 8.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_ConductivityQ_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 863);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  // The unit key and symbol are passed as literals; the display format in slot 4 applies to the
  // raw float value.
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "micro_E-6", "579894aa-9965-2a07-6149-3a3b070b0733", "E-6", "UNIT");
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Conductivity Q", "41497d40-7f85-acf0-8ade-79e3e8d4f3f7", "Conductivity Q", "Testpoint for conductivity analysis function");
  dataObjectDecoratorAttributeBaseArray[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Eight slots in the same order as the optimizer residual factory, differing only in the
		/// HART number and the label strings.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_ConductivityOptimizerModelEvals_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[8];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 844);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Optimizer Model Function Evals", "10285d32-e5c1-acf4-0c27-5e4e76b3d7b2", "Optimizer Model Function Evals", "Testpoint for conductivity analysis function");
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Eight slots: readable/writable pair, not-printable, HART number, help link, format, Ohm
		/// unit, float constraint and user-level validity. This factory adds no label attribute.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CoilImpedance_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[8];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 865);
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "53868ca4-8379-2a07-6153-756d0fde112f", "Ohm", "UNIT");
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  dataObjectDecoratorAttributeBaseArray[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Ten attributes. Unlike the other float factories, the default and the unit use the
		/// Dynamic attribute forms. The dependency in slot 7 lists all nine SU_ fields.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_RawVolumeFlow_1_Attrs()
		{
			  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dataObjectDecoratorAttributeBaseArray = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
  dataObjectDecoratorAttributeBaseArray[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
  dataObjectDecoratorAttributeBaseArray[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 835);
  dataObjectDecoratorAttributeBaseArray[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
  // DynamicFloatDefaultAttribute is used here in place of the Constant default form used by other
  // parameters in this file.
  dataObjectDecoratorAttributeBaseArray[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(0f);
  dataObjectDecoratorAttributeBaseArray[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
  dataObjectDecoratorAttributeBaseArray[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05f);
  dataObjectDecoratorAttributeBaseArray[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "5d998a67-7f8e-5172-6d50-2a2c301b0a4b", "unit", "UNIT");
  global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] dependencyTarget = dataObjectDecoratorAttributeBaseArray;
  int dependencyIndex = 7;
  RuntimeTypeHandle runtimeTypeHandle = typeof (MID_RawVolumeFlow_1_GlobalDep).TypeHandle;
  // Array length 9 matches the nine names written at indices 0 through 8. Adding a unit parameter
  // to the dependency means raising this length as well.
  string[] dependencyNames = new string[9];
  int nameIndex0 = 0;
  dependencyNames[nameIndex0] = "SU_UserVolumeFlowPerDayFactor_1";
  int nameIndex1 = 1;
  dependencyNames[nameIndex1] = "SU_UserVolumeFlowPerDayOffset_1";
  int nameIndex2 = 2;
  dependencyNames[nameIndex2] = "SU_UserVolumeFlowPerHourFactor_1";
  int nameIndex3 = 3;
  dependencyNames[nameIndex3] = "SU_UserVolumeFlowPerHourOffset_1";
  int nameIndex4 = 4;
  dependencyNames[nameIndex4] = "SU_UserVolumeFlowPerMinuteFactor_1";
  int nameIndex5 = 5;
  dependencyNames[nameIndex5] = "SU_UserVolumeFlowPerMinuteOffset_1";
  int nameIndex6 = 6;
  dependencyNames[nameIndex6] = "SU_UserVolumeFlowPerSecondFactor_1";
  int nameIndex7 = 7;
  dependencyNames[nameIndex7] = "SU_UserVolumeFlowPerSecondOffset_1";
  int nameIndex8 = 8;
  dependencyNames[nameIndex8] = "SU_VolumeFlow_1";
  // One DependencyAttribute carries all nine names, paired with the MID_RawVolumeFlow_1_GlobalDep
  // type.
  global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute dependencyAttribute = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(Type.GetTypeFromHandle(runtimeTypeHandle), dependencyNames);
  dependencyTarget[dependencyIndex] = dependencyAttribute;
  dataObjectDecoratorAttributeBaseArray[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "RawVolumeFlow", "cfefeeb3-0605-bd3a-187f-425991428297", "Raw volume flow", "Volume flow befor MID-Sensorblock system filters (0...15)");
  // The user-level validity of 3 is the same value the electrode potential factory uses.
  dataObjectDecoratorAttributeBaseArray[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(3);
return dataObjectDecoratorAttributeBaseArray;
		}

		/// <summary>
		/// Seven attributes, written with an array initializer instead of indexed writes, so each
		/// attribute's slot is its position in the list.
		/// </summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CurrentCoil_1_Attrs()
		{
			  // C# rejects an explicit array length that differs from the number of initializer
			  // elements, so adding or removing an element here also means changing the 7.
			  return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[7]
  {
    new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false),
    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
    new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short) 859),
    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
    new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof (global::CoDIA.Extension.Frameworks.DataObjects.Rules.U16MinMaxRule)),
    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Curr. coil", "2f0bfcfc-06ea-7299-7f04-bcf4a89adffd", "Curr. coil", "used to adjust the coil current system"),
    new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4)
  };
		}
	}
}
