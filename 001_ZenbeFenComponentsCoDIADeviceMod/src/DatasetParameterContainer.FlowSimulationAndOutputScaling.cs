/*
 * Supplies the attribute sets for ten flow-related parameters of the device dataset container.
 * These cover simulation selector and value, a copy of output 1, an on/off flow override, a
 * monitoring delay, a conductivity damping time, and scale and offset pairs for measured values #4
 * and #5. Each private static method allocates a new array, fills fixed slots with decorator
 * instances and returns it, so calls share no state apart from the
 * _String_UpDownloadDatasetParameter member several of them read. Parameters refer to each other
 * only through name strings in the dependency and refresh attributes, so renaming a parameter
 * means editing those strings too.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
	using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
	using global::System;
	using global::System.Collections.Generic;
	using global::CoDIA.Extension.Frameworks.DataObjects.Framework;

	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
	{
		/// <summary>
		/// Builds the attributes of the simulation selector, a 16-bit enumerated value whose list
		/// comes from SimulationSelector_ENUM16 and which is validated by EDDEnumValidationRule.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_SimulationSelector_1_Attrs()
		{
			// Ten slots, indices 0 to 9. The length must match the number of assignments: a larger
			// array leaves null entries at the end, and a smaller one throws
			// IndexOutOfRangeException on the last assignment.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)315);
			attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_SimulationSelector_1_1.html");
			// The default is cast to UInt16 to fit the U16 default attribute.
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((UInt16)33004);
			attrs[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.SimulationSelector_ENUM16));
			attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_SimulationSelector_1_GlobalDep), new string[]{"STD_LockingState_1"});
			// Names both this selector and FLOW_SimulationValue_1. The value parameter carries the
			// identical list, so each of the pair lists the other.
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(new string[]{"FLOW_SimulationSelector_1", "FLOW_SimulationValue_1"});
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "AssignSimulationProcessVariable", "d76f7063-685b-f30a-2663-471c55381ff8", "Assign simulation process variable", "no description available");
			attrs[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "AssignSimulationProcessVariable_TT", "8f656a6d-5539-f915-456a-234945113d06", "Select a process variable for the simulation process that is activated", "no description available");
			// The (1, 2) user level pair appears on nine of the ten parameters here;
			// FLOW_Out1Value_1 is the exception.
			attrs[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the volume flow copy of output 1. It is the only parameter here with a
		/// DeviceReadableWritableAttribute and the only one whose HART config takes a second
		/// argument.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_Out1Value_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
			attrs[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute((Boolean)(true), (Boolean)(false));
			attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)318, true);
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out1Value_1_1.html");
			// Uses a dynamic float default of 0, the same kind as FLOW_SimulationValue_1, rather
			// than the constant defaults of the scale parameters.
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute((Single)(0));
			attrs[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
			// FloatMinMaxRule is given 0.00001f, the same argument passed with every float
			// parameter in this file.
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			// The unit attribute is dynamic, unlike the delay, damping and offset parameters,
			// which fix their unit with ConstantUnitAttribute.
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "4d97999f-9436-1726-f337-1f2318fa03ef", "unit", "UNIT");
			// Lists SU_VolumeFlow_1 plus the eight per-day, per-hour, per-minute and per-second
			// factor and offset entries for user volume flow. These form the volume-flow subset of
			// FLOW_SimulationValue_1's list. It is the only one of the ten lists without
			// STD_LockingState_1.
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_Out1Value_1_GlobalDep), new string[]{"SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_VolumeFlow_1"});
			attrs[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "VolumeFlow", "bd81998c-8c57-2734-6184-72537d504184", "Volume flow", "Copy of the measured value provided by the 1st output");
			// A single-argument validity attribute stands where the other parameters put the (1,
			// 2) user level pair.
			attrs[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((UInt16)(1));
			return attrs;
		}
		/// <summary>
		/// Builds the attributes of an on/off flow override: a U16 enumerated value drawn from
		/// OffOn_ENUM16 and checked by the EDD enum rule, with the same default constant as the
		/// simulation selector.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_PositivZeroReturn_1_Attrs()
		{
			// Eight slots, the fewest in this file; there is no help text entry, only the label.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)310);
			attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_PositivZeroReturn_1_1.html");
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((UInt16)33004);
			attrs[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.OffOn_ENUM16));
			attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_PositivZeroReturn_1_GlobalDep), new string[]{"STD_LockingState_1"});
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FlowOverride", "bafaf5db-16fa-8cb5-cff1-d455713a6c79", "Flow override", "no description available");
			attrs[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the monitoring delay shown under the empty pipe detection label. It is a float in
		/// seconds marked NotVisible, with default 1 and allowed range 0.0 to 100.0.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_MeasVarMonitoringDelay_1_Attrs()
		{
			// Thirteen slots, indices 0 to 12. That ties this method with FLOW_SimulationValue_1
			// as the largest array here.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[13];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)314);
			attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_MeasVarMonitoringDelay_1_1.html");
			// The default 1 lies inside the 0.0–100.0 range set on the next line. Nothing here
			// checks one against the other, so keep the default within range when editing either.
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute((Single)(1));
			attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((Single)(0.0f), (Single)(100.0f));
			// In printf terms 6.1f gives one digit after the point, so the default shows as 1.0.
			// The damping time uses 6.2f and the remaining floats use 6.4f.
			attrs[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.1f");
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Second_s", "bfa0f918-8981-3d53-638e-524069755b99", "s", "UNIT");
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			// Names FLOW_MeasVarMonitoringSelector_1 as well as STD_LockingState_1, tying the
			// delay to its selector parameter too.
			attrs[8] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_MeasVarMonitoringDelay_1_GlobalDep), new string[]{"FLOW_MeasVarMonitoringSelector_1", "STD_LockingState_1"});
			// Affinity 3 is shared only with the damping time; the four scale and offset
			// parameters pass 1.
			attrs[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((Int32)(3), _String_UpDownloadDatasetParameter);
			attrs[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ResponseTimeEmptyPipeDetection", "74c2136a-6745-192e-3934-442506296545", "Response time empty pipe detection", "Delay time for measured variable monitoring");
			// The doubled single quotes are literal characters in a regular C# string, so the text
			// holds two apostrophes on each side of Pipe empty.
			attrs[11] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "ResponseTimeEPD_TT", "03db5c47-43f4-adc2-d102-b794d2e2c0de", "Enter the time before diagnostic message S862 ''Pipe empty'' is displayed for empty pipe detection", "Delay time for measured variable monitoring");
			attrs[12] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the hidden temperature factor, labelled as the scale of measured value #5. It has
		/// default 1, range 0.0 to 3.4E+38, and no unit attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_Out5Scale_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)334);
			attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out5Scale_1_1.html");
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute((Single)(1));
			// 3.4E+38f sits just below Single.MaxValue (about 3.4028235E+38). The upper bound is
			// therefore slightly tighter than the full float span used by FLOW_SimulationValue_1.
			attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((Single)(0.0f), (Single)(3.4E+38f));
			attrs[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			// Both entries of the #5 pair name MID_TemperatureSensorType_1 alongside the locking
			// state, while the #4 pair names only STD_LockingState_1.
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_Out5Scale_1_GlobalDep), new string[]{"STD_LockingState_1", "MID_TemperatureSensorType_1"});
			// Affinity 1 is also passed by the #5 offset and both #4 entries.
			attrs[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((Int32)(1), _String_UpDownloadDatasetParameter);
			attrs[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "TemperatureFactor", "badbd6ed-efcb-96a4-5785-6d4b8a6b4d87", "Temperature factor", "Scale of measured value #5");
			attrs[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the hidden conductivity damping time in seconds, bounded 0.0 to 999.9. It has no
		/// default attribute among its eleven entries.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_In3DampingTime_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)340);
			attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_In3DampingTime_1_1.html");
			// The range sits at index 3 because there is no default slot. Adding a default means
			// enlarging the array and renumbering every later index.
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((Single)(0.0f), (Single)(999.9f));
			attrs[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.2f");
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Second_s", "5e8b999d-7476-3b46-5951-4678d5d9052c", "s", "UNIT");
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			// Depends on MID_ConductivityAvailable_1 as well as on the locking state.
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_In3DampingTime_1_GlobalDep), new string[]{"MID_ConductivityAvailable_1", "STD_LockingState_1"});
			attrs[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((Int32)(3), _String_UpDownloadDatasetParameter);
			attrs[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ConductivityDamping", "c7e802fe-0be3-a5c4-9bd8-9bafbda6bd84", "Conductivity damping", "no description available");
			attrs[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the hidden temperature offset of measured value #5 in kelvin, allowed from
		/// -3.4E+38 to 3.4E+38. An offset of -2.5 K is within range, while the matching factor
		/// above cannot go below 0.0.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_Out5Offset_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)339);
			attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out5Offset_1_1.html");
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((Single)(-3.4E+38f), (Single)(3.4E+38f));
			attrs[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
			// The unit is fixed to K by a constant unit attribute, unlike the dynamic unit of the
			// simulation value.
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Kelvin_K", "549590aa-7f3e-2d2c-f920-ec0c17caf225", "K", "UNIT");
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_Out5Offset_1_GlobalDep), new string[]{"STD_LockingState_1", "MID_TemperatureSensorType_1"});
			attrs[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((Int32)(1), _String_UpDownloadDatasetParameter);
			attrs[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "TemperatureOffset", "c0edfcdb-08eb-6ca2-ba7d-6a567d7c3a82", "Temperature offset", "Offset of measured value #5");
			attrs[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the simulation value, whose default, range and unit are all dynamic attributes.
		/// It is marked NotVisible and has its own help text.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_SimulationValue_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[13];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)316);
			attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_SimulationValue_1_1.html");
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute((Single)(0));
			// Starts from Single.MinValue and Single.MaxValue, the full finite float span of about
			// ±3.4028235E+38.
			attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute((Single)(Single.MinValue), (Single)(Single.MaxValue));
			attrs[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			attrs[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "6faea09b-7f4b-4a74-8696-732b2c253235", "unit", "UNIT");
			// Thirty-one names: the selector, the locking state, five SU_ quantities
			// (conductivity, corrected volume flow, mass flow, temperature, volume flow), and
			// eight factor and offset entries for each of the three flow kinds. That gives 3 × 8 =
			// 24, and 2 + 5 + 24 = 31.
			attrs[8] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_SimulationValue_1_GlobalDep), new string[]{"SU_Conductivity_1", "SU_CorrVolumeFlow_1", "SU_MassFlow_1", "FLOW_SimulationSelector_1", "STD_LockingState_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_Temperature_1", "SU_VolumeFlow_1"});
			// Keep this list in step with the identical one in FLOW_SimulationSelector_1_Attrs.
			attrs[9] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(new string[]{"FLOW_SimulationSelector_1", "FLOW_SimulationValue_1"});
			attrs[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ValueProcessVariable", "21eedd09-0bdf-8ebd-dad3-bd8dd4badc04", "Value process variable", "no description available");
			attrs[11] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "ValueProcessVariable_TT", "1a276410-d9d3-adc9-b5e0-94c8c7cee8fa", "Enter the simulation value for the selected process variable", "no description available");
			attrs[12] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the corrected volume flow factor, the scale of measured value #4. Unlike the #5
		/// factor it carries no NotVisibleAttribute, so its array has ten slots instead of eleven.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_Out4Scale_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)333);
			attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out4Scale_1_1.html");
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute((Single)(1));
			attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((Single)(0.0f), (Single)(3.4E+38f));
			attrs[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			// The #4 pair depends only on STD_LockingState_1, with no sensor-type name.
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_Out4Scale_1_GlobalDep), new string[]{"STD_LockingState_1"});
			attrs[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((Int32)(1), _String_UpDownloadDatasetParameter);
			attrs[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CorrVolumeFlowFactor", "adbcfcfb-049d-8884-d5f9-e13c87764d7f", "Corrected volume flow factor", "Scale of measured value #4");
			attrs[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
		/// <summary>
		/// Builds the corrected volume flow offset of measured value #4 in Nm³/s. It is visible and
		/// has no default, and its range spans negative and positive values like the #5 offset.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] FLOW_Out4Offset_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
			attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)338);
			attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out4Offset_1_1.html");
			// With no default slot, the range moves up to index 2 here, one place earlier than in
			// the #4 factor.
			attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((Single)(-3.4E+38f), (Single)(3.4E+38f));
			attrs[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
			attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "NormalcubicMeterPerSecond_Nm³/s", "549590aa-7f3e-2d2f-6740-1c7f17c9f225", "Nm³/s", "UNIT");
			attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), (Single)(0.00001f));
			attrs[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(global::ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.FLOW_Out4Offset_1_GlobalDep), new string[]{"STD_LockingState_1"});
			// Affinity 1 matches the other three scale and offset entries.
			attrs[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((Int32)(1), _String_UpDownloadDatasetParameter);
			attrs[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CorrVolumeFlowOffset", "b8e0ddf8-11fc-48a3-9bfa-d4cc6e794483", "Corrected volume flow offset", "Offset of measured value #4");
			attrs[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UInt16)(1), (UInt16)(2));
			return attrs;
		}
	}
}
