/*
 * Declares, for eight device parameters, one private static factory each, which builds the
 * decorator attributes that describe that parameter. These cover its HART communication number,
 * visibility, persistence and printing flags, default value, allowed range or enumeration,
 * validation rule, dependency and refresh links, dataset affinity, resource-based label and
 * tooltip, and user level. Every factory allocates and returns a new array on each call, so no
 * attribute instance is shared between calls. The factories never call one another; they are
 * linked only through parameter names written as plain strings, such as the display input selector
 * naming the bargraph values it refreshes and those values naming the selector as a dependency.
 * Renaming a parameter therefore means updating every string list that mentions it.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using System;
	using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
	using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;

	#region DatasetPropertyContainer

	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
	{

		#region Dev_NewCalFactorState_1

		/// <summary>
		/// Describes Dev_NewCalFactorState_1 as an enumerated 16-bit value whose choices come from
		/// OffOn_ENUM16 and are checked by EDDEnumValidationRule. It is the only factory here that
		/// adds DeviceReadableWritableAttribute and NotPrintableAttribute. It is also the only one
		/// that states its user level with UserLevelValidityAttribute rather than
		/// UserLevelAttribute. It has no dependency declaration and no dataset affinity, so it
		/// reaches other parameters only through its refresh list.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] Dev_NewCalFactorState_1_Attrs()
		{
			// The refresh list names 35 parameters: entries 0 through 14 of both calibration
			// history arrays, each written as Name[index].Name, plus the history counter, the
			// calibration factor, the time string, the new calibration factor and this parameter
			// itself. A change to the number of history slots has to be mirrored in both index
			// runs, which are spelled out one by one rather than generated.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// DeviceAccessAttribute == DeviceReadableWritableAttribute
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false),
			// Availability 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(692),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(33004),
			// EDD EnumeratedListDataObjectAttribute
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16)),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(new String[] {"Dev_CalHistoryCalibrationFactor_1[0].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[1].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[2].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[3].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[4].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[5].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[6].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[7].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[8].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[9].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[10].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[11].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[12].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[13].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCalibrationFactor_1[14].Dev_CalHistoryCalibrationFactor_1","Dev_CalHistoryCounterCompatible_1","MID_CalibrationFactor_1","Dev_CalTimeHistoryEntriesString_1[0].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[1].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[2].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[3].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[4].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[5].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[6].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[7].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[8].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[9].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[10].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[11].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[12].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[13].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeHistoryEntriesString_1[14].Dev_CalTimeHistoryEntriesString_1","Dev_CalTimeString_1","Dev_NewCalFactorState_1","Dev_NewCalibrationFactor_1"}),
			// Label and Description (UniversalFiller_NewCalFactorState)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_NewCalFactorState", "0c304e7a-565b-e826-5373-11351f0c0efe", "NewCalFactorState", "no description available"),
			// UserLevel (5 = Debug)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(5),
			};
		}

		#endregion // Dev_NewCalFactorState_1

		#region Dev_CalTimeMinute_1

		/// <summary>
		/// Describes Dev_CalTimeMinute_1 as a non-persistent byte value in minutes, with a constant
		/// unit resource and an 8-bit min/max rule. Its only declared dependency is
		/// STD_LockingState_1, passed through Dev_CalTimeMinute_1_GlobalDep, the same pattern most
		/// other factories here follow. No default value or dataset affinity is declared for it.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] Dev_CalTimeMinute_1_Attrs()
		{
			// The (byte) casts make both range bounds 8-bit values, matching the U8MinMaxRule that
			// checks them. For example, 0 and 59 fall inside the declared range and 60 falls
			// outside it. If the bounds change, they must still fit a byte, because the cast would
			// otherwise wrap them silently.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// Availability 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(),
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(635),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("Dev_CalTimeMinute_1_1.html"),
			// value range
			new  global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute((byte)0, (byte)59),
			// Unit:  Min
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Minute_min", "3b8b99ab-9470-4639-6171-6871f6fe1124", "min", "UNIT"),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Dev_CalTimeMinute_1_GlobalDep), "STD_LockingState_1"),
			// Label and Description (Minute)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Minute", "4a628d95-a29a-2b56-4a7f-2e617d5f8191", "Minute", "Minute used for calibration."),
			// UserLevel (2 = Expert)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(2),
			};
		}

		#endregion // Dev_CalTimeMinute_1

		#region Dev_ResetAllTotalizers_1

		/// <summary>
		/// Describes Dev_ResetAllTotalizers_1 as a non-persistent enumerated value drawn from
		/// Reset_ENUM16 and checked by EDDEnumValidationRule. Like the calibration minute, it
		/// depends only on STD_LockingState_1, here through Dev_ResetAllTotalizers_1_GlobalDep. It
		/// is the only entry in this group limited to user level 1 alone, and one of three that
		/// carry a tooltip.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] Dev_ResetAllTotalizers_1_Attrs()
		{
			// This refresh list uses the overload that takes an integer ahead of the names, as
			// DISP_BackupStatus_1 does. The display input selector uses the names-only form
			// instead. The names are this parameter itself and the three TIC_Value_n parameters,
			// so adding a totalizer means appending its value name here.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// Availability 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(),
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(636),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("Dev_ResetAllTotalizers_1_1.html"),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(32823),
			// EDD EnumeratedListDataObjectAttribute
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(Reset_ENUM16)),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Dev_ResetAllTotalizers_1_GlobalDep), "STD_LockingState_1"),
			// refresh commands 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(500, "Dev_ResetAllTotalizers_1", "TIC_Value_1", "TIC_Value_2", "TIC_Value_3"),
			// Label and Description (ResetAllTotalizers)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ResetAllTotalizers", "2af4dd0b-e2f3-9eb4-03f9-c3dbdea6dcc4", "Reset all totalizers", "no description available"),
			// Tooltip (ResetAllTotalizers)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "ResetAllTotalizers_TT", "202766e7-ede3-a4f1-dbe6-e2d2b3cea904", "Reset all totalizers to 0 and start", "no description available"),
			// UserLevel (1 = Operator)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1),
			};
		}

		#endregion // Dev_ResetAllTotalizers_1

		#region Dev_CustomerName_1

		/// <summary>
		/// Describes Dev_CustomerName_1, shown under the resource key PlantOperator, as a string of
		/// at most 32 characters. The length is enforced twice: once by the validation regex
		/// checked through StringRegexValidationMatchRule, and once by EDDStringSizeAttribute. It
		/// depends on STD_LockingState_1 and is the only entry here with dataset affinity 1; the
		/// display entries use 3 with the same shared dataset name.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] Dev_CustomerName_1_Attrs()
		{
			// As an example, a 32-character name matches the regex and a 33-character name does
			// not. An empty name also matches, because the lower bound is zero. Since "." in .NET
			// regular expressions does not match a line feed by default, a value containing a
			// newline is rejected. The regex bound and the EDD string size must be changed
			// together, and the dash-filled default has to stay within that length.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(693),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("Dev_CustomerName_1_1.html"),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantStringDefaultAttribute("--------------------------------"),
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantStringValidationRegexAttribute("^.{0,32}$"),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Constraints.StringRegexValidationMatchRule)),
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.EDDStringSizeAttribute(32),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Dev_CustomerName_1_GlobalDep), "STD_LockingState_1"),
			// CommunicationObject
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
			// Label and Description (PlantOperator)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "PlantOperator", "aff9d3fc-0afd-2528-7870-4d6d847e629c", "Plant operator", "no description available"),
			// UserLevel (2 = Expert)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(2),
			};
		}

		#endregion // Dev_CustomerName_1

		#region DISP_InputSelector03_1

		/// <summary>
		/// Describes DISP_InputSelector03_1, a hidden enumerated value from
		/// DisplayInputSelector_ENUM16 checked by EDDEnumValidationRule. It declares
		/// MDI_ModuleAvailable_4 and STD_LockingState_1 as dependencies through
		/// DISP_InputSelector03_1_GlobalDep. It carries dataset affinity 3, like the other display
		/// entries for value 3, and is open to user levels 1 and 2.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] DISP_InputSelector03_1_Attrs()
		{
			// The refresh list names DISP_Value03_0Percent_1 and DISP_Value03_100Percent_1. In
			// turn, DISP_Value03_100Percent_1 and DISP_DecimalPlaces03_1 list
			// DISP_InputSelector03_1 among their dependencies, so the selector and the values tied
			// to it are linked in both directions. A new setting bound to this selector needs an
			// entry on each side to stay consistent.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(225),
			// Visibility 
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("DISP_InputSelector03_1_1.html"),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(32989),
			// EDD EnumeratedListDataObjectAttribute
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(DisplayInputSelector_ENUM16)),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(DISP_InputSelector03_1_GlobalDep), "MDI_ModuleAvailable_4", "STD_LockingState_1"),
			// refresh commands 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute("DISP_Value03_0Percent_1", "DISP_Value03_100Percent_1"),
			// CommunicationObject
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
			// Label and Description (ValueXDisplay_3)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ValueXDisplay_3", "addfe8d0-f90e-a5b9-87bd-bb44705c7a9f", "Value 3 display", "Selects the block sending data to the display block"),
			// Tooltip (ValueDisplay_TT)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "ValueDisplay_TT", "abc9fc09-05e6-9e8e-85d3-6c64696c8487", "Select the measured value that is shown on the local display", "Selects the block sending data to the display block"),
			// UserLevel (1 = Operator,2 = Expert)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2),
			};
		}

		#endregion // DISP_InputSelector03_1

		#region DISP_BackupStatus_1

		/// <summary>
		/// Describes DISP_BackupStatus_1, a hidden enumerated value from BackupStatus_ENUM16. It is
		/// the only factory here that passes a second argument, true, to
		/// CommunicationConfigHARTAttribute. Unlike the other display entries, its dependency list
		/// names only MDI_ModuleAvailable_4 and not STD_LockingState_1, and it declares no dataset
		/// affinity. Its default constant equals the input selector's, but the two are read against
		/// different enumeration types.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] DISP_BackupStatus_1_Attrs()
		{
			// This list uses the integer-first refresh overload and names five backup-related
			// display parameters: the action, the device timestamp, the clone and restore
			// availability flags, and the comparison state. Unlike the totalizer reset entry, it
			// does not list this parameter itself.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(217, true),
			// Visibility 
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(32989),
			// EDD EnumeratedListDataObjectAttribute
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(BackupStatus_ENUM16)),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(DISP_BackupStatus_1_GlobalDep), "MDI_ModuleAvailable_4"),
			// refresh commands 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(1500, "DISP_BackupAction_1", "DISP_DeviceDateTimestamp_1", "DISP_IsCloneAvailable_1", "DISP_IsRestoreAvailable_1", "DISP_StateOfCompDisplayAndDevice_1"),
			// Label and Description (BackupState)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BackupState", "a8dcf9fc-079b-393a-2770-3f3a676484a4", "Backup state", "no description available"),
			// UserLevel (1 = Operator,4 = Log-Analysis)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 4),
			};
		}

		#endregion // DISP_BackupStatus_1

		#region DISP_Value03_100Percent_1

		/// <summary>
		/// Describes DISP_Value03_100Percent_1, a hidden float that is the only entry here to use
		/// the dynamic forms of default, range and unit, rather than the constant forms used
		/// elsewhere. Its declared range spans float.MinValue to float.MaxValue, so the declaration
		/// itself excludes no finite value. FloatMinMaxRule is given an extra 1e-5f argument that
		/// none of the other constraints take.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] DISP_Value03_100Percent_1_Attrs()
		{
			// The edit format "6.4f" follows printf style: a minimum width of 6 with four
			// decimals, so 12.5 is shown as 12.5000. The dependency list joins the input selector,
			// module availability and locking state with the conductivity, temperature and flow
			// quantities, all the user factor and offset parameters, and the three totalizer
			// units, all through DISP_Value03_100Percent_1_GlobalDep. Any new quantity the
			// selector can choose needs its parameters added to this list.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(260),
			// Visibility 
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("DISP_Value03_100Percent_1_1.html"),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(0.0f),
			// value range
			new  global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(float.MinValue, float.MaxValue),
			// string edit display format (R4/Rn)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1e-5f),
			// Unit: unit (Unknown)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "5ea7bdb9-a58b-575d-4985-43386b3bf30f", "unit", "UNIT"),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(DISP_Value03_100Percent_1_GlobalDep), "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "DISP_InputSelector03_1", "SU_MassFlow_1", "MDI_ModuleAvailable_4", "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_UserVolumeOffset_1", "SU_Temperature_1", "TIC_TotUnit_1", "TIC_TotUnit_2", "TIC_TotUnit_3", "SU_VolumeFlow_1"),
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
			// Label and Description (100PercentBargraphValueX_3)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "100PercentBargraphValueX_3", "b6e00a0a-2f3e-defd-361c-a4bceac8bce4", "100% bargraph value 3", "no description available"),
			// Tooltip (100PercentBargraphValue_TT)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "100PercentBargraphValue_TT", "acfe1134-3824-f41a-1fc7-c3ded5aec990", "Enter 100% value for bar graph display", "no description available"),
			// UserLevel (1 = Operator,2 = Expert)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2),
			};
		}

		#endregion // DISP_Value03_100Percent_1

		#region DISP_DecimalPlaces03_1

		/// <summary>
		/// Describes DISP_DecimalPlaces03_1, a hidden enumerated value from
		/// DecimalPlacesSelector_ENUM16 checked by EDDEnumValidationRule. Like the bargraph value,
		/// it depends on DISP_InputSelector03_1, MDI_ModuleAvailable_4 and STD_LockingState_1, here
		/// through DISP_DecimalPlaces03_1_GlobalDep, and it shares dataset affinity 3 with the
		/// other value-3 display entries.
		/// </summary>
		static private global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] DISP_DecimalPlaces03_1_Attrs()
		{
			// This entry declares no refresh list, so its only link to the input selector is the
			// dependency entry. Its label and tooltip use different resource keys but carry the
			// same description text, so editing that text means changing both attributes.
			return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
			{
			// CommunicationConfig
			new CommunicationConfigHARTAttribute(238),
			// Visibility 
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
			// HelpLink 
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("DISP_DecimalPlaces03_1_1.html"),
			// default value
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(33134),
			// EDD EnumeratedListDataObjectAttribute
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(DecimalPlacesSelector_ENUM16)),
			// local constraint(s) from dictionary
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
			// reference dependencies 
			new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(DISP_DecimalPlaces03_1_GlobalDep), "DISP_InputSelector03_1", "MDI_ModuleAvailable_4", "STD_LockingState_1"),
			// CommunicationObject
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
			// Label and Description (DecimalPlacesX_3)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DecimalPlacesX_3", "afeed500-def5-8cb1-8bb7-b46b9a3d728f", "Decimal places 3", "Free settable number of decimal after separator for each input on the main measured value page."),
			// Tooltip (DecimalPlaces_TT)
			new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "DecimalPlaces_TT", "baca07e3-efd1-a17a-99de-67af4a647489", "Select the number of decimal places for the display value", "Free settable number of decimal after separator for each input on the main measured value page."),
			// UserLevel (1 = Operator,2 = Expert)
			new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2),
			};
		}

		#endregion // DISP_DecimalPlaces03_1

	}

	#endregion // DatasetPropertyContainer

}
