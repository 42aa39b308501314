/*
 * Builds, for each online menu of the HART session container, a new array of decorator attributes
 * describing that menu. Each array holds a menu constraint marker, a display style, read/write
 * access, the type that lists the menu's items, a literal label and, in most cases, a user level
 * validity. Every method is private, static and self-contained, and creates new attribute
 * instances on each call. The methods share no state except the _String_Parameters_LocalUserLevel
 * value passed to each user level entry. Slot order is the same in every array; only the min/max
 * menu and the burst message records depart from the common six-slot shape.
 */
using System;
using CoDIA.Extension.Frameworks.DataObjects.Framework.Base;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Base;
using CoDIA.Extension.Frameworks.DataObjects.Extensions;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Framework.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Framework.Specialized;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Services;
using CoDIA.Extension.Frameworks.DataObjects.Types;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Specialized;
using CoDIA.Extension.Frameworks.DataObjects.Abstracts;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Base;
using CoDIA.Extension.EDDDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	#pragma warning disable 1591
	public partial class DatasetOnlineMenuContainer : global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.HARTOnlineSessionBase
	{
		/// <summary>
		/// Describes the HART output menu with the EditMethod style, a constant item list and user
		/// level 1. Every method below uses the same fill pattern, so the array-size rule stated
		/// here applies to all of them.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HARTOutput_856299787_1342548974_1_Attrs()
		{
			// The length must equal the highest index filled plus one. Writing a seventh slot
			// without growing the array throws IndexOutOfRangeException. Growing it without
			// filling the new slot returns an array that ends in null.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			// The item list is given as a type, not an instance. The constant variant applies it
			// with no condition, unlike the dynamic variant used by the min/max menu.
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTOutput_856299787_1342548974_1_MenuItemsList));
			// All arguments are literal strings. Every method passes "DeviceModelResources" first
			// and a key that names the menu second. Only the burst message records pass "Record"
			// as the last string instead of "no description available".
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "HARTOutputX", "bfdad9de-d3d7-93ab-a59d-182219016b8a", "HART output", "no description available");
			// Level 1 here. Other menus in this file pass 2 or 3, while the second argument is the
			// same field in every method.
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Testpoints menu. It uses the VectorMenu style instead of EditMethod and requires level
		/// 3, the highest level passed in this file.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TestPointsPage_862543935_235662438_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.VectorMenu);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TestPointsPage_862543935_235662438_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Testpoints", "b4e6d8e5-020c-c4d2-97be-adb338003a6a", "Testpoints", "no description available");
			attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Application menu. It has the same shape and values as the HART output menu; only the
		/// item list type and the label strings differ.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Application_882533553_2144664700_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Application_882533553_2144664700_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Application", "c3ecf00b-f5c5-81ac-99af-b33b31172a8e", "Application", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Min/max values menu. It needs seven slots because it adds a dependency between the item
		/// list and the label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_MinMaxValues_882679735_2062307054_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			// A dynamic list attribute replaces the constant one. It takes the item list type plus
			// two bool arrays of three entries each, both set to true, true, false here. Entries
			// are positional, so editing one value affects only the position it sits at.
			attrs[3] = new DynamicEDDMenuValueListAttribute(typeof(Online_MinMaxValues_882679735_2062307054_1_MenuItemsList), new bool[] {true, true, false}, new bool[] {true, true, false});
			// Links the menu's item list, through the _GlobalDep type, to the path
			// "Parameters.MID_TemperatureSensorType_1". The path is a plain string inside a string
			// array, so the compiler does not check that it matches any parameter.
			attrs[4] = new DependencyAttribute(typeof(Online_MinMaxValues_882679735_2062307054_1_MenuItemsList_GlobalDep), new String[] {"Parameters.MID_TemperatureSensorType_1"});
			attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "MinMaxValuesX", "ceccef04-edf0-998a-93b4-b09a85674458", "Min/max values", "no description available");
			// Index 6 is the last slot, which matches the length of seven set above.
			attrs[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Totalizer 1 menu. Its key ends in _1 and it uses the first of three item list types.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounter_902103066_1645818079_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounter_902103066_1645818079_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "35122735-2d0c-987e-a4f1-d0eec8bdabd6", "Totalizer 1", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Totalizer 2 differs from totalizer 1 only in the item list type, the key suffix _2, the
		/// label text and one character of the identifier string.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounter_902103066_1645818079_2_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounter_902103066_1645818079_2_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "35122735-2d0d-987e-a4f1-d0eec8bdabd6", "Totalizer 2", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Totalizer 3 follows the same shape, with suffix _3 and its own item list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounter_902103066_1645818079_3_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounter_902103066_1645818079_3_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "35122735-2d0e-987e-a4f1-d0eec8bdabd6", "Totalizer 3", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Verification results menu. It uses the VectorMenu style and requires level 2, the only
		/// menu in this file with that level.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HeartbeatVerificationResultExpert_903610764_1422363970_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.VectorMenu);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatVerificationResultExpert_903610764_1422363970_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "VerificationResults", "889e5fa6-88e6-88ac-b750-3efb07f3f135", "Verification results", "no description available");
			attrs[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Burst configuration page 1. It uses the VectorMenu style at level 1, and its label uses
		/// the key BurstConfiguration_1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigXPage_937555571_1762106666_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.VectorMenu);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfigXPage_937555571_1762106666_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "2620ee37-473f-ef16-1d13-2522eb9380e6", "Burst configuration 1", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Burst message record 1. It has five slots and the Record style, and it has no
		/// UserLevelValidityAttribute, so this array carries no user level check at all.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Record_BurstMessage_422542104_937555571_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[5];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Record);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Record_BurstMessage_422542104_937555571_1_MenuItemsList));
			// The label text "Burst message @1" is passed through verbatim. The same key,
			// identifier and text are used by all three record methods.
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record");
			return attrs;
		}

		/// <summary>
		/// Burst configuration page 2. It passes exactly the same label arguments as page 1,
		/// including the key BurstConfiguration_1 and the text "Burst configuration 1". Only its
		/// item list type differs.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigXPage_937555571_1762106666_2_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.VectorMenu);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfigXPage_937555571_1762106666_2_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "2620ee37-473f-ef16-1d13-2522eb9380e6", "Burst configuration 1", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Burst message record 2 matches record 1 except for the item list type. Its label
		/// arguments are identical, and it also omits the user level.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Record_BurstMessage_422542104_937555571_2_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[5];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Record);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Record_BurstMessage_422542104_937555571_2_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record");
			return attrs;
		}

		/// <summary>
		/// Burst configuration page 3. It repeats the label arguments of pages 1 and 2 and differs
		/// only in the item list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigXPage_937555571_1762106666_3_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.VectorMenu);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfigXPage_937555571_1762106666_3_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "2620ee37-473f-ef16-1d13-2522eb9380e6", "Burst configuration 1", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Burst message record 3 is the last of the three five-slot record arrays. It differs from
		/// the other two only in the item list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Record_BurstMessage_422542104_937555571_3_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[5];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Record);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Record_BurstMessage_422542104_937555571_3_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record");
			return attrs;
		}

		/// <summary>
		/// Low flow cut off menu. It uses the EditMethod style with a constant item list and
		/// requires level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_LowFlowCutoff_956782817_1142674156_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_LowFlowCutoff_956782817_1142674156_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "87e7d10f-0bdc-baa4-a48c-b5b87a849d7a", "Low flow cut off", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Sensor electronic module menu. It uses the EditMethod style and requires level 3, like
		/// the testpoints and mainboard menus.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_ModuleISM_978562732_2062307054_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ModuleISM_978562732_2062307054_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorElectronicModule", "34494c3a-a2d2-869a-a0bf-ad9ea0ac9ceb", "Sensor electronic module", "no description available");
			attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Mainboard module menu. It has the same shape as the sensor electronic module menu at
		/// level 3, with its own item list type and label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_ModuleMainboard_984944385_2062307054_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ModuleMainboard_984944385_2062307054_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "ModuleMainboard", "012418f1-e901-c5dd-c7ad-8b929e8b8ec1", "Mainboard module", "no description available");
			attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
			return attrs;
		}

		/// <summary>
		/// Process variable adjustment menu. It uses the EditMethod style, a constant item list and
		/// level 1, and follows the common six-slot shape.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_ProcessVariablesAdjustment_995442909_732696324_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			attrs[0] = new EDDMenuConstraintAttribute();
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.EditMethod);
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ProcessVariablesAdjustment_995442909_732696324_1_MenuItemsList));
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "ProcessVariableAdjustment", "aeb9d1d9-9e8a-6312-12f1-0b0f00f6338b", "Process variable adjustment", "no description available");
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			return attrs;
		}
	}
}
