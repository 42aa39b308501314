/*
 * Builds the decorator attribute sets for a group of menus and pages in the offline HART session.
 * Each private static method creates and returns a new array that marks a data object as an EDD
 * menu and sets its style, access, item list, resource label and user-level validity. The methods
 * share no state and need no call order, and each call allocates a fresh array. Most menus take a
 * fixed item list type; two take a dynamic list plus a dependency attribute naming parameters.
 * Every menu is bound to level 1 of the same local user level parameter.
 */
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.EDDDataTypes;
using EDD = CoDIA.Extension.EDDDataTypes;
using System.Runtime.CompilerServices;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetSessionOfflineMenuContainer	: HARTOfflineSessionBase
	{

		/// <summary>
		/// Attribute set for the "Totalizer 3" menu, shown in Collection style rather than Menu
		/// style; its items come from the fixed list type named below.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpert_1403155563_882533553_3_Attrs()
		{
			// The entries follow one order in every method here: the EDD menu marker, then style,
			// access, item list, an optional dependency, label and user level. Keep that order
			// when adding a menu so the sets stay uniform.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_TotalInventoryCounterExpert_1403155563_882533553_3_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "f4647750-6982-2525-1c19-f5fbd7ad7ad6", "Totalizer 3", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Process variables" menu, in Collection style with a constant item
		/// list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_ProcessValuesExpert_1404910661_470353988_1_Attrs()
		{
			// ConstantLabelAttribute takes the resource set name, a resource key, an identifier, a
			// display text and a description. Keys and identifiers differ between menus, so
			// copying a method means replacing both.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_ProcessValuesExpert_1404910661_470353988_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "082e1d11-283e-f611-1df9-dbc4dbd8b4d1", "Process variables", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Device information 3" page; it uses Menu style, unlike the
		/// Collection-style groups above.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_CDIDeviceInfoPage_1438133376_1961183064_1_Attrs()
		{
			// MenuAccess_NotSet leaves the access mode unassigned here, as in every other method
			// in this class.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_CDIDeviceInfoPage_1438133376_1961183064_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX_3", "15332f17-0246-f03e-0850-36e49a6f45ce", "Device information 3", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Process" page under diagnostic configuration, in Menu style with
		/// a constant item list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_DiagConfigProcessPage_1440788645_672244097_1_Attrs()
		{
			// The user level check pairs the value 1 with _String_Parameters_LocalUserLevel, the
			// same pair every menu here uses.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DiagConfigProcessPage_1440788645_672244097_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "Process", "4941beac-c0b1-939f-a1cd-cba7bfc1b0d2", "Process", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Output 1" page, in Menu style with a constant item list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_OutputValuesExpertPage1_1456564543_1330342154_1_Attrs()
		{
			// The item list type is written fully qualified, although it lives in this namespace;
			// the types resolve the same either way.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_OutputValuesExpertPage1_1456564543_1330342154_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "OutputX_1", "55215723-2825-c178-b1d3-8f96b1b39f17", "Output 1", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the page labelled "Diagnostic behavior", whose resource key is
		/// "EventLevel", in Menu style.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EventClassConfigurationPage_1460675987_1767103922_1_Attrs()
		{
			// The label text and the resource key differ, so searching the resources by the
			// visible text will not find this entry.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_EventClassConfigurationPage_1460675987_1767103922_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "EventLevel", "eb63185c-6744-30eb-0847-fcf7ac899ad4", "Diagnostic behavior", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Display 1" page, in Menu style; its description argument carries
		/// a page reference instead of the placeholder text most menus use.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_DisplayPage1_1461476723_203433788_1_Attrs()
		{
			// The constant item list type is chosen once per attribute instance, so this page's
			// contents do not change with parameter values.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DisplayPage1_1461476723_203433788_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "DisplayX_1", "a002b5db-0203-8ac0-b0b9-8b4930362669", "Display 1", "Tooling Page #50.1"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the HART output group, in Collection style. Its label uses the key
		/// "OutputX", which Offline_Output also uses, but with a different identifier and text.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTOutputOutput_1490216632_856299787_1_Attrs()
		{
			// The two "OutputX" labels are told apart only by their identifier strings. Changing
			// either identifier detaches it from its own resource entry.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_HARTOutputOutput_1490216632_856299787_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "OutputX", "b5d6c8be-d2db-b1e9-e917-e2bb65170946", "Output ", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Diagnostics" page, in Menu style with a constant item list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_DiagnosticsPage_1506925551_862378087_1_Attrs()
		{
			// Same layout as the other Menu-style pages; only the item list type and label
			// arguments differ.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DiagnosticsPage_1506925551_862378087_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "07cccdb1-e9e4-a6c2-d305-c78fa78c7cdd", "Diagnostics", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Advanced setup" page, in Menu style.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_AdvancedSetupPage_1519792463_1645818079_1_Attrs()
		{
			// Its item list type names the entries shown on this page. Adding a submenu means
			// changing that list type, not this array.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_AdvancedSetupPage_1519792463_1645818079_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "AdvancedSetup", "f22c2b12-2dd8-9bcf-96f6-d6a7c59a7bcb", "Advanced setup", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Output" group. It is one of two menus here that use a dynamic
		/// item list, so it also carries a DependencyAttribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Output_1527585532_2144664700_1_Attrs()
		{
			// The dynamic list gets two bool arrays of length 2; default(bool) is false, so both
			// arrays are all false here. The DependencyAttribute names a dependency type and two
			// parameter paths, "Parameters.CurrentOutput_ActInstance" and
			// "Parameters.PulseFrequencyState_ActInstance". Renaming either parameter requires
			// updating these strings, since they are plain text.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new DynamicEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Output_1527585532_2144664700_1_MenuItemsList), new bool[] {default(bool), default(bool) }, new bool[] {default(bool), default(bool) }),
				new DependencyAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Output_1527585532_2144664700_1_MenuItemsList_GlobalDep), new string[] {"Parameters.CurrentOutput_ActInstance", "Parameters.PulseFrequencyState_ActInstance" }),
				new ConstantLabelAttribute("DeviceModelResources", "OutputX", "ebfdc79a-5b61-2336-3968-291f685364ae", "Output", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Low flow cut off" group, in Collection style with a constant item
		/// list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_LowFlowCutOffSelection_1652693260_1121424190_1_Attrs()
		{
			// Built like the other constant-list groups; only the list type and label arguments
			// are specific to it.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_LowFlowCutOffSelection_1652693260_1121424190_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "2b6c052f-1123-fb08-f22e-9e81c5c79d18", "Low flow cut off", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Operation" group. It is the second dynamic-list menu, tied to one
		/// parameter.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_DisplayOperation_1654082446_0_1_Attrs()
		{
			// Both bool arrays have length 3 with the values true, false, true (default(bool)
			// gives the false). The dependency lists only "Parameters.MDI_ModuleAvailable_4",
			// together with its own dependency type.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new DynamicEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DisplayOperation_1654082446_0_1_MenuItemsList), new bool[] {true, default(bool), true }, new bool[] {true, default(bool), true }),
				new DependencyAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DisplayOperation_1654082446_0_1_MenuItemsList_GlobalDep), new string[] {"Parameters.MDI_ModuleAvailable_4" }),
				new ConstantLabelAttribute("DeviceModelResources", "OperationX", "cd15d1f5-f50f-bccc-6ea0-67432d623ea1", "Operation", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Totalizer" group, in Collection style with a constant item list,
		/// separate from the "Totalizer 3" group above.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Totalizers_1656662337_1854475706_1_Attrs()
		{
			// Its label key "TotalizerX" is the base form of the "TotalizerX_3" key used for
			// Totalizer 3.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Collection),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Totalizers_1656662337_1854475706_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "cff7f5f7-fbf8-87b2-9fd7-852b383b1067", "Totalizer", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "Display 2" page, in Menu style; like Display 1, its description
		/// holds a page reference string.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Display_2_1665710045_1202910706_1_Attrs()
		{
			// Its item list type is separate from the one for Display 1, so the two pages can list
			// different items.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Display_2_1665710045_1202910706_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "DisplayX_2", "ac0cf3b3-f2bf-9888-969c-2a1434332590", "Display 2", "Tooling Page #28.2"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the HART input "Configuration" page, in Menu style with a constant
		/// item list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTInputConfigurationPage_1668385972_1209813798_1_Attrs()
		{
			// The label key "Configuration" is generic, so the identifier string is what ties this
			// label to its resource entry.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_HARTInputConfigurationPage_1668385972_1209813798_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "Configuration", "432d675b-3665-f30e-1133-1bf4d8fb75b5", "Configuration", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}


		/// <summary>
		/// Attribute set for the "System units" page, the last menu in this part of the class, in
		/// Menu style.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_SystemUnitsPage_1683801102_605470556_1_Attrs()
		{
			// As in every method here, a new array is returned on each call, so a caller that
			// changes the array does not affect other callers.
			return new DataObjectDecoratorAttributeBase []
			{

				new EDDMenuConstraintAttribute(),
				new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyle_Menu),
				new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccess_NotSet),
				new ConstantEDDMenuValueListAttribute(typeof (ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_SystemUnitsPage_1683801102_605470556_1_MenuItemsList)),
				new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "a4b3c4b0-faf3-b6d4-e0fb-c57eaba19bd4", "System units", "no description available"),
				new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
			};
		}

	}

}
