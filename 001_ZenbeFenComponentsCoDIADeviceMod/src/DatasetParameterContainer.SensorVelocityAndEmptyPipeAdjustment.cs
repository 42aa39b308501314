/*
 * Declares device parameters for the HA_11_3A_0201_5x1B device model as EDD data objects. Public
 * fields hold the parameter objects, and private static methods named after a parameter return the
 * decorator attributes that configure it. Each array can bundle a HART command number, help link,
 * default, range, display format, unit, validation constraint, dependencies, label and user level.
 * A DependencyAttribute pairs a GlobalDep type with the names of the fields it depends on, such as
 * STD_LockingState_1, FLOW_MeasVarMonitoringSelector_1 or the SU_ user volume-flow factors,
 * offsets and unit selectors declared here. Because these links are plain strings, the compiler
 * cannot check them against the field names.
 */
using System;
using System.ComponentModel;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DeviceApplicationModules;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjectsBaseDataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjectsBaseDataTypes.DataTypes;
using CoDIA.Frameworks.DeviceApplicationModules;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;
using CoDIA.Infrastructure.Services;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {

		/// <summary>
		/// Enumerated 16-bit parameter. Both empty-pipe value arrays,
		/// MID_EPDFullAdjustValue_1_Attrs and MID_EPDActualValue_1_Attrs, name it as a dependency
		/// input. Their GlobalDep types are therefore tied to this exact field name, together with
		/// any other names they list.
		/// </summary>
		public EDDEnumerated16DataObject FLOW_MeasVarMonitoringSelector_1;

		/// <summary>
		/// Builds the decorators for the tube inner-diameter parameter. The method allocates a new
		/// array and new attribute objects on every call, so callers never share instances.
		/// Changing one returned array does not affect later calls.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_InnerDiameter_1_Attrs()
		{
			// The default of 0.08 m lies inside the range 0.001 to 3e+38. The printf-style format
			// 6.4f (width 6, four decimals) shows it as 0.0800. The only dependency input is
			// STD_LockingState_1. The label text says the diameter is used to calculate flow
			// values. UserLevelAttribute is given Expert and Supervisor as two separate arguments
			// rather than a combined mask.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x02C5), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(0.08f),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0.001f, 3e+38f), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Meter_m", "4f8f90aa-8586-2a07-6177-0c050808e728", "m", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_InnerDiameter_1_GlobalDep), new String[]{ "STD_LockingState_1"}), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "InnerTubeDiameter", "c3d8f6d0-0bec-ae9f-8ce4-a2737f608857", "Tube inner diameter", "inner diameter of the sensor tube. used to calculate flow values."), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(UserLevelValue.Expert, UserLevelValue.Supervisor)
			};
		}

		/// <summary>
		/// Builds the decorators for the measured flow velocity in m/s. Unlike the inner diameter,
		/// it has no default, range or dependency. Its only constraint is FloatMinMaxRule with the
		/// same 0.00001 argument that every float parameter in this class passes.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_VelocityValue_1_Attrs()
		{
			// DeviceReadableWritableAttribute(true, false) is the pair shared by the six measured
			// values in this class: velocity, integration time, electrode potential, EPD actual
			// value, filtered flow and gain mode. Each of these six uses
			// UserLevelValidityAttribute with a combined mask, here Expert | Supervisor |
			// Operator, instead of UserLevelAttribute.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x02BA), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Meter_per_Second_m/s", "67788ca2-9579-2a07-6184-327612f80d33", "m/s", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FlowVelocity", "c5fdddf1-0e15-343a-187f-3a687e7c5d8d", "Flow velocity", "Measured flow velocity"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((UserLevelValue.Expert | (UserLevelValue.Supervisor | UserLevelValue.Operator)))
			};
		}
		/// <summary>
		/// <para><u>The device parameter MID_EPDFullAdjustValue_1 providiing:</u></para><para>Full pipe adjust value for the EmptyPipeDetection with full pipe in [1]</para><para><br />Dimension: </para><para>The full pipe adjust value is  obtained from the actual EmptyPipeValue by adjusting the device when the device is known full with liquid.</para><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:778;NotVisible;HelpLink:MID_EPDFullAdjustValue_1_1.html;FloatMinMaxRule:0|3.4E+38;EDDEditDisplayFormat:6.0f;Constaint:FloatMinMaxRule,0.000010|Dependency:MID_EPDFullAdjustValue_1_GlobalDep(FLOW_MeasVarMonitoringSelector_1 STD_LockingState_1)|RefreshParameters:1000:MID_EPDAdjustControl_1 MID_EPDAdjustState_1 MID_EPDEmptyAdjustValue_1 MID_EPDFullAdjustValue_1|DeviceReadableWritable:FALSE:FALSE|CommunicationConfigHARTAttribute:778|HelpLink:MID_EPDFullAdjustValue_1_1.html|Label:FullPipeAdjustValue:Adjust value for the EmptyPipeDetection with full pipe. Value if possible in Ohm|UserLevel:Operator:Maintenance:Expert|UnitSystem:UNIT:Ohm_Ohm:Ohm|DatasetAffinity:Supervisor:String_UpDownloadDatasetParameter</c></para>
		/// </summary>
		[Description("<b> Full pipe adjust value for the EmptyPipeDetection with full pipe in [1]</b><br/><br/><b>Dimension: </b><br/>The full pipe adjust value is  obtained from the actual EmptyPipeValue by adjusting the device when the device is known full with liquid.")]
		public EDDFloatDataObject MID_EPDFullAdjustValue_1;

		/// <summary>
		/// Builds the decorators for the full-pipe adjust value of the empty-pipe detection. The
		/// HART command 0x030A is 778 in decimal, which matches the CommandNumber in the field's
		/// summary comment. Keep the two in step when either is edited, since nothing in the code
		/// ties the comment to the attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_EPDFullAdjustValue_1_Attrs()
		{
			// The range 0 to 3.4e+38 reaches just under float.MaxValue. The 6.0f format shows no
			// decimals, so 1234.6 Ohm displays as 1235. Two dependency inputs are listed:
			// FLOW_MeasVarMonitoringSelector_1 and STD_LockingState_1. RefreshParametersAttribute
			// takes 1000 and four names: this parameter itself plus the adjust control, adjust
			// state and empty adjust value, which makes the whole adjust group one refresh set.
			// DatasetAffinityAttribute pairs Supervisor access with
			// _String_UpDownloadDatasetParameter, and NotVisibleAttribute is also applied.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x030A), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_EPDFullAdjustValue_1_1.html"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0f, 3.4e+38f), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.0f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "9c8695ab-9388-2137-6e7b-533a1a6a5f93", "Ohm", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_EPDFullAdjustValue_1_GlobalDep), new String[]{ "FLOW_MeasVarMonitoringSelector_1", "STD_LockingState_1"}), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(1000, new String[]{ "MID_EPDAdjustControl_1", "MID_EPDAdjustState_1", "MID_EPDEmptyAdjustValue_1", "MID_EPDFullAdjustValue_1"}), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.AccessRightLevel.Supervisor, _String_UpDownloadDatasetParameter), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FullPipeAdjustValue", "3c28f4e1-0c0a-a872-acf6-cdbfba63d9dd", "Full pipe adjust value", "Adjust value for the EmptyPipeDetection with full pipe. Value if possible in Ohm"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(UserLevelValue.Operator, UserLevelValue.Expert)
			};
		}
		/// <summary>
		/// <para><u>The device parameter MID_EPDAdjustControl_1 providiing:</u></para><para>Enumerated value of The control mode to set the status of EPD adjust  </para><para><br />Dimension: </para><para>Controls the adjust commands of the EPD.</para><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:779;Writeable</c></para>
		/// </summary>
		[Description("<b> Enumerated value of The control mode to set the status of EPD adjust  </b><br/><br/><b>Dimension: </b><br/>Controls the adjust commands of the EPD.")]
		public EDDEnumerated16DataObject MID_EPDAdjustControl_1;

		/// <summary>
		/// Float parameter for the empty-pipe adjust value. It appears by name in the refresh list
		/// built in MID_EPDFullAdjustValue_1_Attrs, next to MID_EPDAdjustControl_1 and
		/// MID_EPDAdjustState_1. Renaming it must be mirrored in that string array.
		/// </summary>
		public EDDFloatDataObject MID_EPDEmptyAdjustValue_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerSecondFactor_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;FloatDefault:1;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:SECOND</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerSecondFactor_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerHourFactor_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:1;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:HOUR</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerHourFactor_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerMinuteOffset_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:0;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:MINUTE</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerMinuteOffset_1;
		/// <summary>
		/// <para><u>The device parameter SU_VolumeFlow_1 providiing:</u></para><para></para><para><br />Dimension: </para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:METER_PER_SECOND:METER_PER_HOUR:METER_PER_MINUTE:METER_PER_DAY:CUBIC_METER_PER_SECOND:CUBIC_METER_PER_HOUR:CUBIC_METER_PER_MINUTE:CUBIC_METER_PER_DAY:MILLIMETER_PER_SECOND:MILLIMETER_PER_HOUR:MILLIMETER_PER_MINUTE:MILLIMETER_PER_DAY:CENTILITER_PER_SECOND:CENTILITER_PER_HOUR:CENTILITER_PER_MINUTE:CENTILITER_PER_DAY:DECILITER_PER_SECOND:DECILITER_PER_HOUR:DECILITER_PER_MINUTE:DECILITER_PER_DAY:LITER_PER_SECOND:LITER_PER_HOUR:LITER_PER_MINUTE:LITER_PER_DAY:DEKALITER_PER_SECOND:DEKALITER_PER_HOUR:DEKALITER_PER_MINUTE:DEKALITER_PER_DAY:HECTOLITER_PER_SECOND:HECTOLITER_PER_HOUR:HECTOLITER_PER_MINUTE:HECTOLITER_PER_DAY:CUBIC_DECIMETER_PER_SECOND:CUBIC_DECIMETER_PER_HOUR:CUBIC_DECIMETER_PER_MINUTE:CUBIC_DECIMETER_PER_DAY:CUBIC_CENTIMETER_PER_SECOND:CUBIC_CENTIMETER_PER_HOUR:CUBIC_CENTIMETER_PER_MINUTE:CUBIC_CENTIMETER_PER_DAY:CUBIC_MILLIMETER_PER_SECOND:CUBIC_MILLIMETER_PER_HOUR:CUBIC_MILLIMETER_PER_MINUTE:CUBIC_MILLIMETER_PER_DAY:BARREL_PER_SECOND:BARREL_PER_HOUR:BARREL_PER_MINUTE:BARREL_PER_DAY:BBL_PER_SECOND:BBL_PER_HOUR:BBL_PER_MINUTE:BBL_PER_DAY:BBL_UK_PER_SECOND:BBL_UK_PER_HOUR:BBL_UK_PER_MINUTE:BBL_UK_PER_DAY:GALLON_PER_SECOND:GALLON_PER_HOUR:GALLON_PER_MINUTE:GALLON_PER_DAY:GAL_PER_SECOND:GAL_PER_HOUR:GAL_PER_MINUTE:GAL_PER_DAY:GAL_UK_PER_SECOND:GAL_UK_PER_HOUR:GAL_UK_PER_MINUTE:GAL_UK_PER_DAY:IMPERIAL_GALLON_PER_SECOND:IMPERIAL_GALLON_PER_HOUR:IMPERIAL_GALLON_PER_MINUTE:IMPERIAL_GALLON_PER_DAY:OIL_BARREL_PER_SECOND:OIL_BARREL_PER_HOUR:OIL_BARREL_PER_MINUTE:OIL_BARREL_PER_DAY:CARAT_PER_SECOND:CARAT_PER_HOUR:CARAT_PER_MINUTE:CARAT_PER_DAY:CENTIMETER_PER_SECOND:CENTIMETER_PER_HOUR:CENTIMETER_PER_MINUTE:CENTIMETER_PER_DAY:CUBIC_CENTIMETER_PER_SECOND:CUBIC_CENTIMETER_PER_HOUR:CUBIC_CENTIMETER_PER_MINUTE:CUBIC_CENTIMETER_PER_DAY:CUBIC_CUBIT_PER_SECOND:CUBIC_CUBIT_PER_HOUR:CUBIC_CUBIT_PER_MINUTE:CUBIC_CUBIT_PER_DAY:CUBIC_FATHOM_PER_SECOND:CUBIC_FATHOM_PER_HOUR:CUBIC_FATHOM_PER_MINUTE:CUBIC_FATHOM_PER_DAY:CUBIC_FEET_PER_SECOND:CUBIC_FEET_PER_HOUR:CUBIC_FEET_PER_MINUTE:CUBIC_FEET_PER_DAY:CUBIC_FOOT_PER_SECOND:CUBIC_FOOT_PER_HOUR:CUBIC_FOOT_PER_MINUTE:CUBIC_FOOT_PER_DAY:CUBIC_INCH_PER_SECOND:CUBIC_INCH_PER_HOUR:CUBIC_INCH_PER_MINUTE:CUBIC_INCH_PER_DAY:CUBIC_NOVA_PER_SECOND:CUBIC_NOVA_PER_HOUR:CUBIC_NOVA_PER_MINUTE:CUBIC_NOVA_PER_DAY:CUBIC_IN_PER_SECOND:CUBIC_IN_PER_HOUR:CUBIC_IN_PER_MINUTE:CUBIC_IN_PER_DAY:CUBIC_METER_PER_SECOND:CUBIC_METER_PER_HOUR:CUBIC_METER_PER_MINUTE:CUBIC_METER_PER_DAY:CUBIC_MILE_PER_SECOND:CUBIC_MILE_PER_HOUR:CUBIC_MILE_PER_MINUTE:CUBIC_MILE_PER_DAY:CUBIC_MILES_PER_SECOND:CUBIC_MILES_PER_HOUR:CUBIC_MILES_PER_MINUTE:CUBIC_MILES_PER_DAY:CUBIC_MM_PER_SECOND:CUBIC_MM_PER_HOUR:CUBIC_MM_PER_MINUTE:CUBIC_MM_PER_DAY:CUBIC_YARD_PER_SECOND:CUBIC_YARD_PER_HOUR:CUBIC_YARD_PER_MINUTE:CUBIC_YARD_PER_DAY:CUBIC_YD_PER_SECOND:CUBIC_YD_PER_HOUR:CUBIC_YD_PER_MINUTE:CUBIC_YD_PER_DAY:DECIMETER_PER_SECOND:DECIMETER_PER_HOUR:DECIMETER_PER_MINUTE:DECIMETER_PER_DAY:FATHOM_PER_SECOND:FATHOM_PER_HOUR:FATHOM_PER_MINUTE:FATHOM_PER_DAY:FEET_PER_SECOND:FEET_PER_HOUR:FEET_PER_MINUTE:FEET_PER_DAY:FOOT_PER_SECOND:FOOT_PER_HOUR:FOOT_PER_MINUTE:FOOT_PER_DAY:IN_PER_SECOND:IN_PER_HOUR:IN_PER_MINUTE:IN_PER_DAY:INCH_PER_SECOND:INCH_PER_HOUR:INCH_PER_MINUTE:INCH_PER_DAY:LITER_PER_SECOND:LITER_PER_HOUR:LITER_PER_MINUTE:LITER_PER_DAY:MILE_PER_SECOND:MILE_PER_HOUR:MILE_PER_MINUTE:MILE_PER_DAY:MILLIMETER_PER_SECOND:MILLIMETER_PER_HOUR:MILLIMETER_PER_MINUTE:MILLIMETER_PER_DAY:NOVA_PER_SECOND:NOVA_PER_HOUR:NOVA_PER_MINUTE:NOVA_PER_DAY:YARD_PER_SECOND:YARD_PER_HOUR:YARD_PER_MINUTE:YARD_PER_DAY</c></para>
		/// </summary>
		public EDDEnumerated16DataObject SU_VolumeFlow_1;
		/// <summary>
		/// <para><u>The device parameter SU_Temperature_1 providiing:</u></para><para></para><para><br />Dimension: </para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:KELVIN:CELSIUS:FAHRENHEIT</c></para>
		/// </summary>
		public EDDEnumerated16DataObject SU_Temperature_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerMinuteFactor_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:1;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:MINUTE</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerMinuteFactor_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerDayOffset_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:0;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:DAY</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerDayOffset_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerDayFactor_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:1;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:DAY</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerDayFactor_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerSecondOffset_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:0;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:SECOND</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerSecondOffset_1;
		/// <summary>
		/// <para><u>The device parameter SU_UserVolumeFlowPerHourOffset_1 providiing:</u></para><para></para><para><br />Dimension: NumberFactor</para><para /><para><u>XmlComments for EDDL file:</u></para><para><c>CommandNumber:2;Writeable;FloatDefault:0;Constaint:FloatMinMaxRule,0.000010|HelpLink:;CommunicationConfigHARTAttribute:2|Label:;UserLevel:Maintenance:Expert|UnitSystem:NumberFactor:HOUR</c></para>
		/// </summary>
		[Description("<b> </b><br/><br/><b>Dimension: NumberFactor</b>")]
		public EDDFloatDataObject SU_UserVolumeFlowPerHourOffset_1;
		/// <summary>
		/// <para><u>The device parameter MID_EPDAdjustState_1 providiing:</u></para><para>Enumerated value of Is the 1 valid adjust settings are not added up.</para><para />
		/// </summary>
		[Description("Is the 1 valid adjust settings are not added up.")]
		public EDDEnumerated16DataObject MID_EPDAdjustState_1;

		/// <summary>
		/// Bit-enumerated 16-bit locking state. Five dependency lists in this class name it: inner
		/// diameter, full-pipe adjust value, electronics temperature minimum, adjust gain length
		/// and volume-flow assignable. The link is only a string, so a rename still compiles but
		/// leaves those five lists pointing at the old name.
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;

		/// <summary>
		/// Builds the decorators for the current integration time. The unit is milliseconds, and
		/// the 6.4f format shows four decimals, so 20 displays as 20.0000.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_CurrentIntegrationTime_1_Attrs()
		{
			// A read-side value with no default, range or dependency; it carries only the common
			// FloatMinMaxRule constraint. The description in its label is the literal text "no
			// description available", the same text the coating reference label uses.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x033E), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "68ef0d0f-8786-2c4a-6b73-815d7e687792", "ms", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentIntegrationTime", "1a045b4e-7654-1d0f-2ffd-99e8ddd6dd05", "Current integration time", "no description available"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((UserLevelValue.Expert | (UserLevelValue.Supervisor | UserLevelValue.Operator)))
			};
		}

		/// <summary>
		/// Builds the decorators for the present voltage of electrode 1, measured against the
		/// reference electrode. The unit is volts.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_CurrentElectrode1Potential_1_Attrs()
		{
			// ConstantLabelAttribute takes its arguments in this order: resource file, resource
			// key, GUID, display text, description. ConstantUnitAttribute follows a similar
			// pattern: resource file, key, GUID, unit symbol, then "UNIT". Here the key is
			// CurrentElectrodeXPotential_1 and the display text is "Current potential electrode
			// 1". Every label and unit in this class follows these orders, so a swapped argument
			// would show up as the wrong text rather than a compile error.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x0340), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Volt_V", "9ceffcf8-c5e5-903a-6735-6378896080a7", "V", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentElectrodeXPotential_1", "9f86976b-5f30-06e5-1167-f82761651d69", "Current potential electrode 1", "This value is the voltage of a single measuring electrode referred to the reference electrode of the magmeter sensor. It is the value at the present moment in time."), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((UserLevelValue.Expert | (UserLevelValue.Supervisor | UserLevelValue.Operator)))
			};
		}

		/// <summary>
		/// Builds the decorators for the coating reference value. It has no unit attribute, so it
		/// is shown as a plain number.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_CoatingPRef_1_Attrs()
		{
			// The default of 0.0324 lies in the range 0 to 1 and shows as 0.0324 under 6.4f. The
			// DependencyAttribute names a GlobalDep type but passes no input field names. In the
			// user-level mask, OR-ing Operator several times gives the same bits as once, so the
			// value equals Operator | Maintenance | SIL | Expert. NotPrintableAttribute is also
			// applied here, as it is on the filtered flow, gain length and volume-flow assignable
			// parameters.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x03FB), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(0.0324f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0f, 1f), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_CoatingPRef_1_GlobalDep)), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingPRef", "0b1146f8-00ea-7299-7ffd-abf0d2eae7de", "CoatingPRef", "no description available"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UserLevelValue.Operator | (UserLevelValue.Operator | (UserLevelValue.Operator | (UserLevelValue.Operator | (UserLevelValue.Maintenance | (UserLevelValue.SIL | UserLevelValue.Expert)))))))
			};
		}

		/// <summary>
		/// Builds the decorators for the all-time minimum of the electronics temperature. This is
		/// the only array in this class that uses DynamicRangeAttribute. It pairs it with
		/// DynamicFloatDefaultAttribute and DynamicUnitAttribute, whose key is "_unit" with display
		/// text "unit" rather than a fixed physical unit.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ElecTempMin_1_Attrs()
		{
			// The range -3.4e+38 to 3.4e+38 covers nearly every finite float. The default of 1000
			// shows as 1000.0 under the 6.1f format. SU_Temperature_1 is listed as an input beside
			// STD_LockingState_1; that field's summary gives Kelvin, Celsius and Fahrenheit as its
			// unit choices. UserLevelAttribute takes Operator and Supervisor as two arguments.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x02BC), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_ElecTempMin_1_1.html"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(1000f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(-3.4e+38f, 3.4e+38f), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.1f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "4d538aab-8e75-6217-2635-232433030d2d", "unit", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_ElecTempMin_1_GlobalDep), new String[]{ "STD_LockingState_1", "SU_Temperature_1"}), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MinimumValueX", "b3f1e6f5-f385-003a-3489-516c756e657a", "Minimum value", "All-time minimum value of electronics temperature."), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(UserLevelValue.Operator, UserLevelValue.Supervisor)
			};
		}

		/// <summary>
		/// Builds the decorators for the measured empty-pipe detection value. Like the full-pipe
		/// adjust value, it is expressed in Ohm and uses the 6.0f format, so fractions are rounded
		/// away on display.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_EPDActualValue_1_Attrs()
		{
			// NotPersistentAttribute, DeviceReadableWritableAttribute(true, false) and
			// NotVisibleAttribute are all applied. The only dependency input is
			// FLOW_MeasVarMonitoringSelector_1. The full-pipe adjust value lists this same input
			// plus the locking state, which is absent here. The UserLevelValidity mask holds
			// Operator alone, the narrowest mask among the measured values in this class.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x0308), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_EPDActualValue_1_1.html"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.0f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "4f8e8197-8c89-3035-3365-3d4351f81834", "Ohm", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_EPDActualValue_1_GlobalDep), new String[]{ "FLOW_MeasVarMonitoringSelector_1"}), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MeasuredValueEPD", "ccdbf4d3-effe-b9a5-8ba1-86344c387aa8", "Measured value EPD", "This is the actual value of the Empty Pipe Detection. If possible in Ohm"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(UserLevelValue.Operator)
			};
		}

		/// <summary>
		/// Builds the decorators for the volume flow after the MID system filter. Its default and
		/// unit come from the Dynamic attribute variants, with the same "_unit" key as the
		/// temperature minimum.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_FilteredVolumeFlow_1_Attrs()
		{
			// The dependency lists nine inputs: a factor and an offset for each of day, hour,
			// minute and second, plus the unit selector SU_VolumeFlow_1. The summaries of those
			// fields give each factor a default of 1 and each offset a default of 0. The filtered
			// flow's default is DynamicFloatDefault(0), and visibility is Expert | Maintenance.
			// All nine names must stay spelled exactly as the fields, or the GlobalDep type will
			// be linked to a name that no longer exists.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x0342), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(0f), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "83afb09c-ac7c-625d-4885-856a7060334b", "unit", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_FilteredVolumeFlow_1_GlobalDep), new String[]{ "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_VolumeFlow_1"}), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FilteredVolumeFlow", "2be5eefb-0c01-a096-9cf8-c8e4d381d4e6", "Filtered volume flow", "this is the Volume flow after the MID system Filter (adapive Filter)"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((UserLevelValue.Expert | UserLevelValue.Maintenance))
			};
		}

		/// <summary>
		/// Builds the decorators for the amplifier's present gain mode, an enumerated 16-bit value.
		/// Per its label, this is either a fixed high or low gain or the choice the automatic
		/// switching has made.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_CurrentGainMode_1_Attrs()
		{
			// ConstantEDDEnumeratedListAttribute binds the allowed values to
			// AmplifierGainMode_ENUM16, and the constraint is EDDEnumValidationRule instead of
			// FloatMinMaxRule. The default 946 is given as a raw ushort, not as an enum member, so
			// the compiler does not check it against AmplifierGainMode_ENUM16. The visibility mask
			// covers Expert, Maintenance, SIL, Supervisor and Operator.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x02D5), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((ushort)946), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(AmplifierGainMode_ENUM16)), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentGainMode", "becaf9d7-fcdc-ac8c-bbe3-776b587d7b9f", "Current gain mode", "Some MID devices have two gains to measure the electrode voltage (high and low). The gain can be choosen either to be fixed at high or low, or it can be choosen to be switched automatically by the amplifier itself, as needed. When choosen to switch automatically, the Current gain mode tells if the automatic has selected high or low at the present moment in time."), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((UserLevelValue.Expert | (UserLevelValue.Maintenance | (UserLevelValue.SIL | (UserLevelValue.Supervisor | UserLevelValue.Operator)))))
			};
		}

		/// <summary>
		/// Builds the decorators for the duration of the hardware gain adjust, in seconds. Its
		/// label describes it as a production parameter.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_AdjustGainLength_1_Attrs()
		{
			// The default of 1 s lies in the range 0 to 3e+38, shown as 1.0000 under 6.4f. The
			// parameter is marked both NotPersistent and NotPrintable, and its only dependency
			// input is STD_LockingState_1. It is the only parameter in this class whose user-level
			// mask combines MEST with Expert, Maintenance, SIL, Operator and Supervisor.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x032A), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0f, 3e+38f), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Second_s", "4f8b9982-8582-324a-6a61-33608b091806", "s", "UNIT"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001f), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_AdjustGainLength_1_GlobalDep), new String[]{ "STD_LockingState_1"}), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Adj. Gain Length", "d0fb476a-4466-a3f7-2d63-0b1334a1e907", "Adj. Gain Length", "Parameter for Production to set or get the duration length of hardware gain adjust"), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((UserLevelValue.Expert | (UserLevelValue.Maintenance | (UserLevelValue.SIL | (UserLevelValue.Operator | (UserLevelValue.MEST | UserLevelValue.Supervisor))))))
			};
		}

		/// <summary>
		/// Builds the decorators for a string parameter. Unlike every other array in this class, it
		/// has no label, unit, range or display format; its size is set by EDDStringSizeAttribute
		/// instead.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_VolumeFlowAssignable_1_Attrs()
		{
			// The regex ^.{0,126}$ accepts 0 to 126 characters other than line breaks. An empty
			// string therefore passes and a 127-character one fails, which agrees with
			// EDDStringSize(126); change both limits together. StringRegexValidationMatchRule is
			// the constraint type, STD_LockingState_1 is the only dependency input, and the user
			// level is MEST alone.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(), 
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)0x02DD), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""), 
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantStringValidationRegexAttribute("^.{0,126}$"), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Constraints.StringRegexValidationMatchRule)), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.EDDStringSizeAttribute((ushort)126), 
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_VolumeFlowAssignable_1_GlobalDep), new String[]{ "STD_LockingState_1"}), 
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(UserLevelValue.MEST)
			};
		}
    }
}
