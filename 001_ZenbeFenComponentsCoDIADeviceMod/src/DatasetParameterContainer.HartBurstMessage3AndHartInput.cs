/*
 * Builds the static attribute sets that describe one device model's third burst-message parameters
 * and its HART input parameters, as part of the partial DatasetParameterContainer. Each private
 * static method allocates a fixed-length array of DataObjectDecoratorAttributeBase and fills it
 * slot by slot. The slots hold a HART communication setting, a help page, a default, the allowed
 * values as an enumeration list or a range, a validation rule type, an optional dependency class
 * with the names it lists, a dataset affinity, label texts and a user level. None of these methods
 * touches instance state, and every call returns a newly built array.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	
	
	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
	{
		
		/// <summary>data object</summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject HI_FailsafeMode_1;
		
		/// <summary>data object</summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated8DataObject HI_CaptureMode_1;
		
		/// <summary>data object</summary>
		public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDBitEnumerated16DataObject STD_LockingState_1;
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstTriggerMode_3_Attrs()
		{
			// Fills nine slots, so the array length must stay equal to the highest index plus one.
			// A shorter array throws IndexOutOfRangeException at the first index past its end, and
			// a longer one leaves null entries at the tail. Each call creates the array and every
			// attribute object anew, so two calls never share an instance.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
			// This short-plus-byte overload is used by every burst-message method in this file,
			// each with 2 as the byte. The HART input methods further down use other overloads.
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1056)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstTriggerMode_3_1.html");
			// The default is a U8 value, matching the 8-bit enumeration list in the next slot.
			// HI_FailsafeMode_1_Attrs pairs a U16 default with a 16-bit list in the same way.
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(0)));
			return_value[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.BurstTriggerMode_ENUM8));
			// The rule is passed as a Type, so this method never builds a rule object. The same
			// EDDEnumValidationRule type is set in every method here that carries an enumeration
			// list.
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			// The string array lists data objects by name, and STD_LockingState_1 matches a field
			// declared in this class. These are plain string literals, so renaming that field does
			// not update them; every method here that lists it must be edited by hand.
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HBM_BurstTriggerMode_3_GlobalDep), new string[] {
                        "STD_LockingState_1"});
			// The first argument is 1 here and for both update periods, and 3 for every other
			// parameter that has an affinity. _String_UpDownloadDatasetParameter is the second
			// argument in each affinity in this file.
			return_value[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
			// Gives a resource set name, a resource key, an identifier string and two literal
			// texts. The key and identifier are unique per parameter, apart from the unit keys
			// further down.
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstTriggerMode", "caf2df01-fb00-7ea8-c6d2-aea3d94b8d85", "Burst trigger mode", "no description available");
			// Takes a single argument here and for both update periods. Parameters with an
			// affinity of 3 pass two arguments instead.
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode3_3_Attrs()
		{
			// Has the same nine-slot layout as the trigger-mode method. It differs in its HART
			// number, help link, default, enumeration type, dependency class, affinity, label and
			// user level.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1052)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode3_3_1.html");
			// The default of 250 is shared by all three device-variable-code methods, so changing
			// it in one leaves the other two as they are.
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(250)));
			return_value[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.BurstVariables_ENUM8));
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HBM_BurstDeviceVariableCode3_3_GlobalDep), new string[] {
                        "STD_LockingState_1"});
			return_value[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			// The label key number is one below the number in the method name. For example, Code2
			// maps to BurstVariable_1, Code3 to BurstVariable_2 and Code6 to BurstVariable_5.
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstVariable_2", "1c244cef-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 2", "Definbes the DV Codes for the Burst Message, if the Cmd include DV");
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstMinPeriod_3_Attrs()
		{
			// Needs ten slots because it adds a range and a unit to the usual set and still
			// carries a dependency. HBM_BurstMaxPeriod_3_Attrs has no dependency and therefore
			// only nine slots.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1054)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstMinPeriod_3_1.html");
			// The default of 1000 sits below the max-period default of 2000 set in
			// HBM_BurstMaxPeriod_3_Attrs. No code in this file ties the two values together.
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU32DefaultAttribute(((uint)(1000)));
			// The bounds 0 and 4294967295 are uint.MinValue and uint.MaxValue. The range therefore
			// excludes no value a uint can hold; for example, both 1000 and 4294967295 fall inside
			// it.
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((uint)(0)), ((uint)(4294967295)));
			// Gives a resource set name, the key milliSecond_ms, an identifier string, the text
			// "ms" and a category text. HBM_BurstMaxPeriod_3_Attrs repeats this key with a
			// different identifier string.
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "5c7290a8-897e-283e-3562-807c160af028", "ms", "UNIT");
			// Uses the uint rule, in step with the uint range and the U32 default above. The
			// byte-ranged manufacturer ID uses U8MinMaxRule instead.
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U32MinMaxRule));
			return_value[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HBM_BurstMinPeriod_3_GlobalDep), new string[] {
                        "STD_LockingState_1"});
			return_value[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
			return_value[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MinUpdatePeriod", "b2e4e8f1-eff4-aba1-beb7-3f597e776d7c", "Min. update period", "no description available");
			return_value[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode6_3_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1059)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode6_3_1.html");
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(250)));
			return_value[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.BurstVariables_ENUM8));
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HBM_BurstDeviceVariableCode6_3_GlobalDep), new string[] {
                        "STD_LockingState_1"});
			return_value[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstVariable_5", "1c274cf2-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 5", "Defines the DV Codes for the Burst Message, if the Cmd include DV");
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstMaxPeriod_3_Attrs()
		{
			// Lacks a DependencyAttribute, so the affinity, label and user level sit at indexes 6,
			// 7 and 8 rather than 7, 8 and 9 as in the min-period method. Adding a dependency
			// would mean growing the array to ten and shifting those slots.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1055)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstMaxPeriod_3_1.html");
			// The default of 2000 is twice the min-period default of 1000. The range and the unit
			// repeat the min-period setup.
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU32DefaultAttribute(((uint)(2000)));
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((uint)(0)), ((uint)(4294967295)));
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "667290a8-897e-283e-3562-807c160af020", "ms", "UNIT");
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U32MinMaxRule));
			return_value[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MaxUpdatePeriod", "aaeee8f1-eff4-aba1-beb7-3f5976816d7c", "Max. update period", "no description available");
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstCommand_3_Attrs()
		{
			// Has the same nine-slot layout as the trigger mode, but uses the BurstCmdCodes_ENUM8
			// list and an affinity of 3.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1049)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstCommand_3_1.html");
			// The default of 2 is a U8 value checked against the BurstCmdCodes_ENUM8 list in the
			// next slot.
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(2)));
			return_value[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.BurstCmdCodes_ENUM8));
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HBM_BurstCommand_3_GlobalDep), new string[] {
                        "STD_LockingState_1"});
			return_value[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstCommand_3", "c1eff2f6-00e9-5c07-4f62-557e887d5b71", "Burst command 3", "Define the HART Cmd to be send in the Burst Message");
			// Passes two user-level arguments (1, 2), as do all other parameters here with an
			// affinity of 3.
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode2_3_Attrs()
		{
			// Shares the exact slot layout of the Code3 and Code6 methods. Only the HART number,
			// help link, dependency class and label differ.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[9];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1051)), ((byte)(2)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode2_3_1.html");
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(250)));
			return_value[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.BurstVariables_ENUM8));
			return_value[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HBM_BurstDeviceVariableCode2_3_GlobalDep), new string[] {
                        "STD_LockingState_1"});
			return_value[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstVariable_1", "1c234cee-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 1", "Definbes the DV Codes for the Burst Message, if the Cmd include DV");
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HI_FailsafeMode_1_Attrs()
		{
			// Fills eleven slots. It adds NotVisibleAttribute and a ConstantHelpAttribute to the
			// usual set, and its default and enumeration are 16-bit.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
			// Uses the short-only HART overload, like the source ID and failsafe-value methods.
			// The input-status method uses a short-plus-bool overload.
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(902)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HI_FailsafeMode_1_1.html");
			// The U16 default of 248 pairs with the HartInputFailsafeMode_ENUM16 list and with the
			// field HI_FailsafeMode_1. That field is declared as EDDEnumerated16DataObject.
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((ushort)(248)));
			return_value[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HartInputFailsafeMode_ENUM16));
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			// Lists two names, HI_CaptureMode_1 and STD_LockingState_1, both of which are fields
			// of this class. As elsewhere, these names are string literals that field renames do
			// not update.
			return_value[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HI_FailsafeMode_1_GlobalDep), new string[] {
                        "HI_CaptureMode_1",
                        "STD_LockingState_1"});
			return_value[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FailureMode", "b9c6f88b-9285-fa3a-4868-686c847b6a72", "Failure mode", "Failsafe mode");
			// Adds help text next to the label, using the same resource set. Its last argument
			// repeats the label's description text "Failsafe mode".
			return_value[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "FailureModeHARTInput_TT", "92eddad8-d194-73a5-ba01-e7d7dcb05793", "Define behavior if external process variable is missed", "Failsafe mode");
			return_value[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}

		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HI_SourceSlaveManufacturerID_1_Attrs() {
			// Fills twelve slots. In place of a default and an enumeration list, it has a byte
			// range, an edit format and a display format.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[12];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(895)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HI_SourceSlaveManufacturerID_1_1.html");
			// The bounds 0 and 255 span the whole byte type. The U8MinMaxRule in slot 6 matches
			// this byte range.
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((byte)(0)), ((byte)(255)));
			// The edit format and the display format are set to the same "#x" string. Keeping the
			// two in step makes a value display in the same form it is entered.
			return_value[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditFormatAttribute("#x");
			return_value[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDDisplayFormatAttribute("#x");
			return_value[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule));
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HI_SourceSlaveManufacturerID_1_GlobalDep), new string[] {
                        "HI_CaptureMode_1",
                        "STD_LockingState_1"});
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ManufacturerID", "0d043ebd-d9d4-99be-dddb-d1e3fee0e0e9", "Manufacturer ID", "no description available");
			return_value[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "ManufactureID_SourceSlave_TT", "ca4e184e-4451-1232-1161-4c6953322312", "Enter manufacture ID of external device", "no description available");
			return_value[11] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HI_DeviceVariableInputStatus_1_Attrs()
		{
			// Fills eight slots and is the only method here without NotVisible, a dependency or a
			// dataset affinity. In place of UserLevelAttribute, it uses
			// UserLevelValidityAttribute.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[8];
			// DeviceReadableWritableAttribute appears only in this method, with the arguments true
			// then false.
			return_value[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
			// Uses the overload that takes a bool after the HART number, passing true. No other
			// method in this file calls that overload.
			return_value[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(903)), true);
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HI_DeviceVariableInputStatus_1_1.html");
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(0)));
			return_value[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DVStatus_ENUM8));
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
			return_value[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Status", "bbfaecb9-eee5-a385-e4ea-eb815f6d6a89", "Status", "no description available");
			return_value[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HI_FailsafeValue_1_Attrs()
		{
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(904)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HI_FailsafeValue_1_1.html");
			// The float bounds are -1.4E+21f and 1.4E+21f, set symmetrically around zero.
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-1.4E+21f, 1.4E+21f);
			// Sets one combined edit-and-display format, "6.2f". The ID methods instead set two
			// separate "#x" formats.
			return_value[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.2f");
			// This is the only constraint in this file given an extra argument: the float 1E-05f
			// passed after the FloatMinMaxRule type.
			return_value[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), ((float)(1E-05f)));
			// Lists three names, adding HI_FailsafeMode_1 to the capture-mode and locking-state
			// names used by the other HART input parameters.
			return_value[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HI_FailsafeValue_1_GlobalDep), new string[] {
                        "HI_CaptureMode_1",
                        "HI_FailsafeMode_1",
                        "STD_LockingState_1"});
			return_value[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FailureValue", "a0ccf109-088b-290c-614d-60697b7e778a", "Failure value", "Custom failsafe value");
			return_value[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "FailureValue_TT", "98e6100d-e4c2-5050-2f83-706f8b696f7a", "Enter value to be used by the device if input value from external device is missing", "Custom failsafe value");
			return_value[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
		
		/// <summary>constant data object attributes</summary>
		private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HI_SourceSlaveDeviceID_1_Attrs()
		{
			// Has the same twelve-slot layout as the manufacturer-ID method, with uint types in
			// place of byte.
			global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] return_value = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[12];
			return_value[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(897)));
			return_value[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
			return_value[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HI_SourceSlaveDeviceID_1_1.html");
			// The upper bound of 16777215 is 2^24 − 1, the largest value that fits in 24 bits. For
			// example, 0xFFFFFF lies inside the range and 0x1000000 lies outside it, even though
			// both fit in a uint.
			return_value[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((uint)(0)), ((uint)(16777215)));
			return_value[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditFormatAttribute("#x");
			return_value[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDDisplayFormatAttribute("#x");
			// Uses the uint rule, in step with the uint range above. It is the same U32MinMaxRule
			// used by both update periods.
			return_value[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U32MinMaxRule));
			return_value[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HI_SourceSlaveDeviceID_1_GlobalDep), new string[] {
                        "HI_CaptureMode_1",
                        "STD_LockingState_1"});
			return_value[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
			return_value[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DeviceID", "b6ec04ef-d6d4-8444-6579-5650742a6856", "Device ID", "no description available");
			return_value[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "DeviceID_TT", "b8f8f6db-cec9-93a8-af79-5768375a3b90", "Enter device ID of external device", "no description available");
			return_value[11] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
			return return_value;
		}
	}
}
