/*
 * Describes seventeen menus of an online HART device model as arrays of decorator attributes, with
 * one private static method per menu inside the partial DatasetMasterOnlineMenuContainer class.
 * Each method allocates a new array on every call, so no caller shares or mutates another caller's
 * copy. Every array pairs a menu constraint with a style code, an access code, a value list naming
 * the type that holds the menu's items, a label drawn from the DeviceModelResources table, and a
 * user-level check on _String_Parameters_LocalUserLevel. Two menus use a dynamic value list
 * instead of a constant one and add a DependencyAttribute that names device parameters.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using CoDIA.Extension.Frameworks.DataObjects.Framework;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.Framework.DynamicVariables;
    using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using CoDIA.Extension.EDDDataTypes;

    public partial class DatasetMasterOnlineMenuContainer: HARTOnlineDeviceModelBase
    {
        /// <summary>
        /// The label uses resource key InformationX with the text "Information". The value-list
        /// type reuses this method's name stem with a _MenuItemsList suffix, and every method in
        /// this class follows that same pattern.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_HARTInfo_257645326_856299787_1_Attrs()
        {
            // Every method in this class keeps the same attribute order: the menu constraint
            // first, then style, access, value list, any dependency, the label, and the user-level
            // check last.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_HARTInfo_257645326_856299787_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "InformationX", "efdfaad9-ccd1-9695-3349-17482b356ba3", "Information", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This is one of the two menus here whose items come from DynamicEDDMenuValueListAttribute
        /// rather than a constant list. It is also one of the two that carry a DependencyAttribute
        /// naming device parameters.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_OutputConditioningSelection_302374515_1121424190_1_Attrs()
        {
            // The two bool arrays each have two elements, one for each path in the
            // DependencyAttribute below (CurrentOutput_ActInstance and
            // PulseFrequencyState_ActInstance). The first array is all true, and the second keeps
            // C#'s default of all false. The _GlobalDep type is named from the value-list type's
            // name plus that suffix.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new DynamicEDDMenuValueListAttribute(typeof(Online_OutputConditioningSelection_302374515_1121424190_1_MenuItemsList), new bool[2] { true, true }, new bool[2]),
                new  DependencyAttribute(typeof(Online_OutputConditioningSelection_302374515_1121424190_1_MenuItemsList_GlobalDep), "Parameters.CurrentOutput_ActInstance", "Parameters.PulseFrequencyState_ActInstance"),
                new  ConstantLabelAttribute("DeviceModelResources", "OutputConditioning", "afc75978-763f-d214-051f-1707fd080f3d", "Output conditioning", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This menu uses style code 2, like the other page-named menus and the current output
        /// menu, while the remaining menus use 5. Access code 0 is shared by all seventeen methods.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_InventoryCounterPage_310972542_1963813280_1_Attrs()
        {
            // The user-level argument here is 3. Only three menus pass something other than the 1
            // used by the other fourteen: this one, the heartbeat page with 2, and the formulas
            // menu with 4.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_InventoryCounterPage_310972542_1963813280_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "InventoryCounter", "2939cf40-4b3f-10fe-40ab-dceabdb9b0e5", "Inventory counter", "no description available"),
                new  UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This is the other dynamic menu, and it has a single dependency:
        /// PulseFrequencyState_ActInstance. The output conditioning menu also lists that path, so a
        /// change to the path must be made in both DependencyAttribute lists.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_PFSOutputSelection_312763988_1121424190_1_Attrs()
        {
            // Both bool arrays have one element, matching the single dependency path; the first is
            // true and the second defaults to false. The label key ends in _1, giving this menu
            // the "output 1" text.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new DynamicEDDMenuValueListAttribute(typeof(Online_PFSOutputSelection_312763988_1121424190_1_MenuItemsList), new bool[1] { true }, new bool[1]),
                new  DependencyAttribute(typeof(Online_PFSOutputSelection_312763988_1121424190_1_MenuItemsList_GlobalDep), "Parameters.PulseFrequencyState_ActInstance"),
                new  ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "a17e382a-4c19-2932-4f58-2ffdc90b1356", "Pulse/frequency/switch output 1", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This is the only menu in this class marked with NotPrintableAttribute. It also passes
        /// the highest user-level argument, 4.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_PlantFormulas_324958438_1354255253_1_Attrs()
        {
            // NotPrintableAttribute sits directly after the menu constraint. Every later attribute
            // in this array is therefore one position further on than in the other sixteen arrays.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  NotPrintableAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_PlantFormulas_324958438_1354255253_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "Formulas", "b3dfcc0c-0111-c3a1-90c1-3f2a31270f72", "Formulas", "no description available"),
                new  UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// The method name ends with 396879129, the same number that opens the Simulation menu's
        /// method name; SimulationPage1 ends with it as well.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_SimulationPage2_343566690_396879129_1_Attrs()
        {
            // The label's last argument is a page reference text, not the "no description
            // available" placeholder that every other label here passes. Its key, SimulationX_2,
            // differs from the SimulationX_1 key of the first simulation page, so the two pages
            // resolve to separate resource entries.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_SimulationPage2_343566690_396879129_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "SimulationX_2", "a9bbded3-f705-c9a2-bcc3-aaa9a97990a5", "Simulation 2", "Tooling Page #103.1"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This configuration page uses style code 2 and user level 1, and both its label key and
        /// its text are "Configuration".
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_DiagConfigConfigPage_343683031_672244097_1_Attrs()
        {
            // The value list is constant, and there is no dependency attribute. The item set comes
            // only from the Online_DiagConfigConfigPage_343683031_672244097_1_MenuItemsList type.
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_DiagConfigConfigPage_343683031_672244097_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "Configuration", "08231617-3bd7-8ccc-a6cc-d7c5c387b1e5", "Configuration", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This heartbeat settings page is the only menu here that passes user level 2. It shares
        /// style code 2 with the other page-style menus.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatBaseSettingsExpert_351126796_1768281044_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "HeartbeatBaseSettings", "9cbb95df-e729-de01-1df9-070bfcecd77f", "Heartbeat base settings", "no description available"),
                new  UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// The label key UserSpecificUnits does not match the method's ArbitraryUnits stem.
        /// Searching the resources by method name will therefore not find this label.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_ArbitraryUnits_358753815_1012299316_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_ArbitraryUnits_358753815_1012299316_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "UserSpecificUnits", "202c3a67-0a0a-d4b6-9d9f-a5948f94a5b7", "User-specific units", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// The resource key is the singular OutputValue, while the label text is the plural "Output
        /// values". Both are passed exactly as written.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_OutputValues_359665482_1854475706_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_OutputValues_359665482_1854475706_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "OutputValue", "cecefb0a-1105-9492-92b8-bda7332a3b5a", "Output values", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This empty pipe detection page uses style code 2 with a constant item list and user
        /// level 1, the same pattern as the other page-named menus.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_EmptyPipeDetPage_373016845_154751816_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_EmptyPipeDetPage_373016845_154751816_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "EmptyPipeDetection", "1c0d005e-565c-c0df-dabd-a6ac9b7281dc", "Empty pipe detection", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This simulation menu uses style code 5. SimulationPage1 and SimulationPage2 both end
        /// their method names with this method's leading number, 396879129.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_Simulation_396879129_862378087_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_Simulation_396879129_862378087_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "SimulationX", "e4f7ebf0-d9cf-90a5-8b54-383c3a494bab", "Simulation", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// Although it is not named as a page, this menu uses style code 2 like the page menus. Its
        /// label key, CurrentOutputXY, also differs from the CurrentOutputXSelection stem.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_CurrentOutputXSelection_399067624_1722825862_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutputXSelection_399067624_1722825862_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY", "22283122-4a51-e902-0e07-05cbb7c1e623", "Current output", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// The method stem is CDIEthernetConfig, while the label key and text are WebServer and
        /// "Web server". A search for the displayed text will lead here only through the label, not
        /// through the method name.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_CDIEthernetConfig_399072945_1342548974_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_CDIEthernetConfig_399072945_1342548974_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "WebServer", "b4b9afdb-a4fe-b4cf-c7c6-a7837c8ba368", "Web server", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// The method stem is EventHandling, but the menu is labelled DiagnosticHandling. Its name
        /// ends with 1354255253, the same number that ends the formulas menu's method name.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_EventHandling_414131171_1354255253_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)5),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_EventHandling_414131171_1354255253_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "DiagnosticHandling", "1c40306a-fcfe-bca4-a2b7-b29179887fc8", "Diagnostic handling", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This low flow cut off page uses style code 2, a constant item list and user level 1.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_LowFlowCutoffPage_437986299_956782817_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_LowFlowCutoffPage_437986299_956782817_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "e927b6d6-f2e2-aedc-a9e6-dcbe4c95b1ec", "Low flow cut off", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }

        /// <summary>
        /// This first simulation page pairs with SimulationPage2 through the SimulationX_1 and
        /// SimulationX_2 label keys. Unlike the second page, it passes the "no description
        /// available" placeholder as its description.
        /// </summary>
        private static  DataObjectDecoratorAttributeBase[] Online_SimulationPage1_455046690_396879129_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]{
                new  EDDMenuConstraintAttribute(),
                new  ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)2),
                new  ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)0),
                new  ConstantEDDMenuValueListAttribute(typeof(Online_SimulationPage1_455046690_396879129_1_MenuItemsList)),
                new  ConstantLabelAttribute("DeviceModelResources", "SimulationX_1", "a9bbded3-f705-c9a1-bcc3-aaa9a97990a4", "Simulation 1", "no description available"),
                new  UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
    }
}
