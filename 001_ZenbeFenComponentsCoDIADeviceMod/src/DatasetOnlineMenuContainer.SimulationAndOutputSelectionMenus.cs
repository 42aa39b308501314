/*
 * Builds, for part of the online session's menu tree, the decorator attribute arrays that describe
 * each menu. Each array holds a constraint marker, a style, read access, an items-list type, a
 * resource-backed label and a user-level gate. Each method returns a new array on every call, and
 * none of them keeps state. Two menus use a dynamic items list paired with a dependency type and
 * parameter paths. The rest name a fixed items-list type.
 */
using CoDIA.BasicDataTypes;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.PathSets;
using CoDIA.Extension.Frameworks.DataObjects.ResourceResolving;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.UserInteraction;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.WrapperClasses;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.Streaming;
using CoDIA.Extension.Frameworks.EDDDataObjects.ResourceResolving;
using CoDIA.Extension.Frameworks.EDDDataObjects.UserInteraction;
using CoDIA.Extension.Frameworks.EDDDataObjects.UserInteraction.Actions;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.Streaming;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.OrderedItemsLists;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.UnorderedItemsLists;
using CoDIA.Extension.Frameworks.EDDDataObjects.UserInteraction.Method;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Constants;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
        // *****************************************************************************************************
        // HA_11_3A_0201_5x1B_Dataset_Online Menu ListContainer
        // *****************************************************************************************************
        public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
        {
			// HART Info
            private static DataObjectDecoratorAttributeBase[] Online_HARTInfo_257645326_856299787_1_Attrs()
            {
                // The label attribute takes five strings: the resource set name, the resource key,
                // an identifier, a fallback text and a description. The user-level gate pairs the
                // number 1 with the local user-level parameter name. The Formulas, Heartbeat and
                // Inventory counter menus use the same pattern with higher numbers, so changing
                // the number moves this menu into a different tier.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_HARTInfo_257645326_856299787_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "InformationX", "efdfaad9-ccd1-9695-3349-17482b356ba3", "Information", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Output conditioning
            private static DataObjectDecoratorAttributeBase[] Online_OutputConditioningSelection_302374515_1121424190_1_Attrs()
            {
                // Unlike the fixed menus, this one uses a dynamic items list. Its two bool arrays
                // each have two entries, matching the two parameter paths in the
                // DependencyAttribute, one for the current output instance and one for the
                // pulse/frequency state instance. When you add or remove a path, keep both array
                // lengths equal to the path count so they stay in step. The dependency type is
                // separate from the items-list type, and the two are passed to different
                // attributes.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new DynamicEDDMenuValueListAttribute(typeof(Online_OutputConditioningSelection_302374515_1121424190_1_MenuItemsList), new bool[] { false, false }, new bool[] { false, false }), new DependencyAttribute(typeof(Online_OutputConditioningSelection_302374515_1121424190_1_MenuItemsList_GlobalDep), "Parameters.CurrentOutput_ActInstance", "Parameters.PulseFrequencyState_ActInstance"), new ConstantLabelAttribute("DeviceModelResources", "OutputConditioning", "afc75978-763f-d214-051f-1707fd080f3d", "Output conditioning", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Inventory counter
            private static DataObjectDecoratorAttributeBase[] Online_InventoryCounterPage_310972542_1963813280_1_Attrs()
            {
                // Style is eMethod here, not eStructure. The gate number is 3, the only menu in
                // this group at that level. The items list is the constant form, so its contents
                // depend only on the items-list type and not on any parameter paths.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_InventoryCounterPage_310972542_1963813280_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "InventoryCounter", "2939cf40-4b3f-10fe-40ab-dceabdb9b0e5", "Inventory counter", "no description available"), new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel) };
            }

			// Pulse/frequency/switch output
            private static DataObjectDecoratorAttributeBase[] Online_PFSOutputSelection_312763988_1121424190_1_Attrs()
            {
                // This is the single-path case of the dynamic pattern. Each bool array has one
                // entry, matching the one path, "Parameters.PulseFrequencyState_ActInstance". That
                // same path is the second entry in the output conditioning menu's dependency.
                // Editing the path string here therefore does not change the other menu, and each
                // must be updated separately.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new DynamicEDDMenuValueListAttribute(typeof(Online_PFSOutputSelection_312763988_1121424190_1_MenuItemsList), new bool[] { false }, new bool[] { false }), new DependencyAttribute(typeof(Online_PFSOutputSelection_312763988_1121424190_1_MenuItemsList_GlobalDep), "Parameters.PulseFrequencyState_ActInstance"), new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "a17e382a-4c19-2932-4f58-2ffdc90b1356", "Pulse/frequency/switch output 1", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Formulas
            private static DataObjectDecoratorAttributeBase[] Online_PlantFormulas_324958438_1354255253_1_Attrs()
            {
                // This is the only array in this group that includes a NotPrintableAttribute. It
                // sits second, right after the constraint marker. It also carries the highest gate
                // number here, 4. Apart from those two differences it follows the same
                // constant-list, eStructure, read-only layout as the HART Info menu.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new NotPrintableAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_PlantFormulas_324958438_1354255253_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "Formulas", "b3dfcc0c-0111-c3a1-90c1-3f2a31270f72", "Formulas", "no description available"), new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel) };
            }

			// Simulation 2
            private static DataObjectDecoratorAttributeBase[] Online_SimulationPage2_343566690_396879129_1_Attrs()
            {
                // The description argument here is "Tooling Page #103.1", whereas its sibling
                // pages pass "no description available". The resource key ends in _2. The
                // Simulation 1 menu uses the key ending _1, and its identifier string differs in
                // only a few characters. Keep each key paired with its own identifier when
                // renaming.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationPage2_343566690_396879129_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "SimulationX_2", "a9bbded3-f705-c9a2-bcc3-aaa9a97990a5", "Simulation 2", "Tooling Page #103.1"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Configuration
            private static DataObjectDecoratorAttributeBase[] Online_DiagConfigConfigPage_343683031_672244097_1_Attrs()
            {
                // This menu uses eMethod style, a constant items list, read access and gate level
                // 1. Its items-list type is the only part that sets it apart from the other
                // eMethod pages in this group. Its contents are therefore changed by editing that
                // type, not this array.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_DiagConfigConfigPage_343683031_672244097_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "Configuration", "08231617-3bd7-8ccc-a6cc-d7c5c387b1e5", "Configuration", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Heartbeat base settings
            private static DataObjectDecoratorAttributeBase[] Online_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs()
            {
                // The gate level is 2 here, between the level-1 pages and the level-3 inventory
                // counter. This is the only use of 2 in this group.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatBaseSettingsExpert_351126796_1768281044_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "HeartbeatBaseSettings", "9cbb95df-e729-de01-1df9-070bfcecd77f", "Heartbeat base settings", "no description available"), new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel) };
            }

			// User-specific units
            private static DataObjectDecoratorAttributeBase[] Online_ArbitraryUnits_358753815_1012299316_1_Attrs()
            {
                // The resource key "UserSpecificUnits" differs from the fallback text
                // "User-specific units" in spacing and hyphenation. The key is what looks up the
                // localized resource, and the fallback text is separate from it. Renaming one
                // without the other leaves them out of step.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_ArbitraryUnits_358753815_1012299316_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "UserSpecificUnits", "202c3a67-0a0a-d4b6-9d9f-a5948f94a5b7", "User-specific units", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Output values
            private static DataObjectDecoratorAttributeBase[] Online_OutputValues_359665482_1854475706_1_Attrs()
            {
                // This menu uses eStructure style with a constant list at level 1. Note that the
                // resource key is singular, "OutputValue", while the fallback text is plural.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_OutputValues_359665482_1854475706_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "OutputValue", "cecefb0a-1105-9492-92b8-bda7332a3b5a", "Output values", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Empty pipe detection
            private static DataObjectDecoratorAttributeBase[] Online_EmptyPipeDetPage_373016845_154751816_1_Attrs()
            {
                // This follows the same eMethod, constant-list, level-1 layout as the
                // Configuration and Low flow cut off pages. It differs from them only in its
                // items-list type and label arguments.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_EmptyPipeDetPage_373016845_154751816_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "EmptyPipeDetection", "1c0d005e-565c-c0df-dabd-a6ac9b7281dc", "Empty pipe detection", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Simulation
            private static DataObjectDecoratorAttributeBase[] Online_Simulation_396879129_862378087_1_Attrs()
            {
                // This menu is the structure-style Simulation entry. Its key is "SimulationX",
                // without a suffix, which distinguishes it from the eMethod-style keys
                // "SimulationX_1" and "SimulationX_2" used by the numbered simulation pages.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_Simulation_396879129_862378087_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "SimulationX", "e4f7ebf0-d9cf-90a5-8b54-383c3a494bab", "Simulation", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Current output
            private static DataObjectDecoratorAttributeBase[] Online_CurrentOutputXSelection_399067624_1722825862_1_Attrs()
            {
                // Although the comment above says "Current output", the resource key is
                // "CurrentOutputXY". The fallback text matches the comment. Style is eMethod,
                // while the related output conditioning menu is eStructure.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutputXSelection_399067624_1722825862_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY", "22283122-4a51-e902-0e07-05cbb7c1e623", "Current output", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Web server
            private static DataObjectDecoratorAttributeBase[] Online_CDIEthernetConfig_399072945_1342548974_1_Attrs()
            {
                // The method name refers to Ethernet configuration, but the label key and fallback
                // text are "WebServer" and "Web server". What a user sees comes only from the
                // label attribute. The method name has no bearing on the displayed text.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_CDIEthernetConfig_399072945_1342548974_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "WebServer", "b4b9afdb-a4fe-b4cf-c7c6-a7837c8ba368", "Web server", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Diagnostic handling
            private static DataObjectDecoratorAttributeBase[] Online_EventHandling_414131171_1354255253_1_Attrs()
            {
                // This menu uses the eStructure layout with a constant list at level 1. The method
                // name says event handling, while the label key is "DiagnosticHandling". As
                // elsewhere, the label attribute alone determines the displayed text.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eStructure), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_EventHandling_414131171_1354255253_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "DiagnosticHandling", "1c40306a-fcfe-bca4-a2b7-b29179887fc8", "Diagnostic handling", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Low flow cut off
            private static DataObjectDecoratorAttributeBase[] Online_LowFlowCutoffPage_437986299_956782817_1_Attrs()
            {
                // This menu has eMethod style, read access and gate level 1. Its resource key is
                // written "LowFlowCutoff", while the fallback text spells it as "cut off". The two
                // strings are independent.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_LowFlowCutoffPage_437986299_956782817_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "e927b6d6-f2e2-aedc-a9e6-dcbe4c95b1ec", "Low flow cut off", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

			// Simulation 1
            private static DataObjectDecoratorAttributeBase[] Online_SimulationPage1_455046690_396879129_1_Attrs()
            {
                // This page is the counterpart of Simulation 2. Its identifier differs from
                // Simulation 2's in two characters, and its key ends in _1. Unlike the Simulation
                // 2 page, its description is "no description available". Both pages share the
                // eMethod style, the constant-list form and gate level 1.
                return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.eMethod), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read), new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationPage1_455046690_396879129_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "SimulationX_1", "a9bbded3-f705-c9a1-bcc3-aaa9a97990a4", "Simulation 1", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
            }

        }
}
