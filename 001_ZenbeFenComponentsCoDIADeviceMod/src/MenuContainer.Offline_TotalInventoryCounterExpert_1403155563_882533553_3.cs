/*
 * Builds, for a set of offline HART menu entries, the arrays of decorator attributes that describe
 * each entry's constraint, menu style, method access, item list, localized label and user-level
 * check. Each private static factory allocates a fixed-size array, fills every slot and returns
 * it, so every call yields a new array with new attribute instances. Most factories use a constant
 * item-list type and six slots. Offline_Output and Offline_DisplayOperation instead use a dynamic
 * item list paired with a DependencyAttribute, which takes them to seven slots. All labels come
 * from the "DeviceModelResources" set, and all factories pass the same level and
 * _String_Parameters_LocalUserLevel to the validity attribute.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Attributes;
    using global::CoDIA.Extension.Services.UserManagement;
    using global::CoDIA.Framework.Devices;
    using global::CoDIA.Frameworks.DataObjects.Base;
    using global::CoDIA.Frameworks.DataObjects;
    using global::CoDIA.Extension.Frameworks.DataObjects.MenuStructure;
    using global::CoDIA.Extension.Frameworks.DataObjects.Menus;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.EDDDataTypes;
    using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;


    /// <summary>
    /// Attributes of the container class according the extended menu structure.
    /// </summary>
    public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {
        
        /// <summary>
        /// Builds the set for the "Totalizer 3" entry: a menu constraint, Menuitem style, no method
        /// access, the constant item list
        /// Offline_TotalInventoryCounterExpert_1403155563_882533553_3_MenuItemsList, a label and a
        /// user-level check. The array is built on each call, so callers never share instances.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_TotalInventoryCounterExpert_1403155563_882533553_3_Attrs() {
            // The size 6 must equal the number of slots filled below. A larger size would leave
            // trailing null entries, and a smaller one would throw IndexOutOfRangeException at the
            // last assignment.
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            // The item list is passed as a Type handle to the nested list class, not as item
            // instances. Adding or removing an item therefore changes that class, not this
            // factory.
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpert_1403155563_882533553_3_MenuItemsList));
            // Arguments are the resource set "DeviceModelResources", the key "TotalizerX_3", an
            // identifier string, the text "Totalizer 3" and a description. Every factory here uses
            // the same resource set and the same five-argument shape.
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "TotalizerX_3",
               "f4647750-6982-2525-1c19-f5fbd7ad7ad6",
               "Totalizer 3",
               @"no description available");
            // The level 1 and the static _String_Parameters_LocalUserLevel member appear
            // identically in every factory in this file. Changing one entry's level check means
            // editing only its own final slot.
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Uses the same six-slot pattern for the "Process variables" entry, also styled Menuitem.
        /// It differs from the totalizer factory only in its item-list type, the label key
        /// "ProcessVariables" and its identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_ProcessValuesExpert_1404910661_470353988_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessValuesExpert_1404910661_470353988_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "ProcessVariables",
               "082e1d11-283e-f611-1df9-dbc4dbd8b4d1",
               "Process variables",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the six-slot set for "Device information 3". Unlike the two factories above, it
        /// uses EnumMenuStyle.Menu. Ten of the seventeen factories here use Menu, and the other
        /// seven use Menuitem.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_CDIDeviceInfoPage_1438133376_1961183064_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CDIDeviceInfoPage_1438133376_1961183064_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "DeviceInformationX_3",
               "15332f17-0246-f03e-0850-36e49a6f45ce",
               "Device information 3",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Process" page set, styled Menu. Its label key and text are the same word,
        /// "Process", unlike most entries, whose keys carry suffixes such as X or _3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_DiagConfigProcessPage_1440788645_672244097_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagConfigProcessPage_1440788645_672244097_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "Process",
               "4941beac-c0b1-939f-a1cd-cba7bfc1b0d2",
               "Process",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Output 1" page set. Its key "OutputX_1" follows the same numbering scheme as
        /// "DisplayX_1" and "DisplayX_2", with the trailing digit matching the digit in the text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_OutputValuesExpertPage1_1456564543_1330342154_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_OutputValuesExpertPage1_1456564543_1330342154_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "OutputX_1",
               "55215723-2825-c178-b1d3-8f96b1b39f17",
               "Output 1",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the set for the EventClassConfigurationPage entry. Its label key "EventLevel" and
        /// its text "Diagnostic behavior" share no words, so searching the resources by visible
        /// text will not lead back to this key.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_EventClassConfigurationPage_1460675987_1767103922_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EventClassConfigurationPage_1460675987_1767103922_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "EventLevel",
               "eb63185c-6744-30eb-0847-fcf7ac899ad4",
               "Diagnostic behavior",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Display 1" page set. It is one of two factories, with Display_2, whose
        /// description argument is not the "no description available" placeholder used everywhere
        /// else.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_DisplayPage1_1461476723_203433788_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayPage1_1461476723_203433788_1_MenuItemsList));
            // The verbatim @ string keeps the description literal exactly as written. The #
            // character needs no escaping in either string form.
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "DisplayX_1",
               "a002b5db-0203-8ac0-b0b9-8b4930362669",
               "Display 1",
               @"Tooling Page #50.1");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the Menuitem set for the HARTOutputOutput entry. It uses the label key "OutputX",
        /// as the Offline_Output factory does, but with a different identifier string and the text
        /// "Output " with a trailing space instead of "Output".
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_HARTOutputOutput_1490216632_856299787_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTOutputOutput_1490216632_856299787_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "OutputX",
               "b5d6c8be-d2db-b1e9-e917-e2bb65170946",
               "Output ",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Diagnostics" page set with the key "DiagnosticsX". It has the plain six-slot
        /// layout, a constant item list and no dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_DiagnosticsPage_1506925551_862378087_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagnosticsPage_1506925551_862378087_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "DiagnosticsX",
               "07cccdb1-e9e4-a6c2-d305-c78fa78c7cdd",
               "Diagnostics",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Advanced setup" page set. Its layout is identical to the other Menu-style
        /// factories; only the item-list type, key, identifier and text differ.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_AdvancedSetupPage_1519792463_1645818079_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_AdvancedSetupPage_1519792463_1645818079_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "AdvancedSetup",
               "f22c2b12-2dd8-9bcf-96f6-d6a7c59a7bcb",
               "Advanced setup",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds seven slots instead of six, because the item list is dynamic and a
        /// DependencyAttribute is added at index 4. This shifts the label to index 5 and the
        /// user-level check to index 6, so code that assumes fixed positions cannot read slot 4 as
        /// the label here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_Output_1527585532_2144664700_1_Attrs() {
            // The size 7 matches the seven assignments below. Dropping the dependency would
            // require shrinking this to 6 and renumbering the later slots.
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[7];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            // DynamicEDDMenuValueListAttribute takes the item-list type plus two bool arrays. Here
            // each array holds two entries, all false. In the DisplayOperation factory each holds
            // three entries, true, false, true, so in both uses the two arrays are identical to
            // each other.
            ret[3] = new DynamicEDDMenuValueListAttribute(typeof(Offline_Output_1527585532_2144664700_1_MenuItemsList), new bool[] {
                        false,
                        false}, new bool[] {
                        false,
                        false});
            // Ties the GlobalDep type to the parameter paths
            // "Parameters.CurrentOutput_ActInstance" and
            // "Parameters.PulseFrequencyState_ActInstance". These are plain strings, so the
            // compiler will not catch a renamed parameter.
            ret[4] = new DependencyAttribute(typeof(Offline_Output_1527585532_2144664700_1_MenuItemsList_GlobalDep), new string[] {
                        "Parameters.CurrentOutput_ActInstance",
                        "Parameters.PulseFrequencyState_ActInstance"});
            // Reuses the key "OutputX" from the HARTOutputOutput factory, but with its own
            // identifier string and the text "Output".
            ret[5] = new ConstantLabelAttribute("DeviceModelResources",
               "OutputX",
               "ebfdc79a-5b61-2336-3968-291f685364ae",
               "Output",
               @"no description available");
            ret[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Low flow cut off" entry, styled Menuitem, with a constant item list. Its key
        /// "LowFlowCutoff" and its text differ in spacing and case.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_LowFlowCutOffSelection_1652693260_1121424190_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_LowFlowCutOffSelection_1652693260_1121424190_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "LowFlowCutoff",
               "2b6c052f-1123-fb08-f22e-9e81c5c79d18",
               "Low flow cut off",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the second dynamic entry, "Operation". Like Offline_Output, it has seven slots
        /// with the dependency at index 4, but it depends on a single parameter.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_DisplayOperation_1654082446_0_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[7];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            // Each bool array has three entries, true, false, true, one more than in
            // Offline_Output. Both arrays are spelled out separately with the same values, so a
            // change to one needs a matching look at the other.
            ret[3] = new DynamicEDDMenuValueListAttribute(typeof(Offline_DisplayOperation_1654082446_0_1_MenuItemsList), new bool[] {
                        true,
                        false,
                        true}, new bool[] {
                        true,
                        false,
                        true});
            // The one-element path array names "Parameters.MDI_ModuleAvailable_4" and is paired
            // with the type Offline_DisplayOperation_1654082446_0_1_MenuItemsList_GlobalDep.
            ret[4] = new DependencyAttribute(typeof(Offline_DisplayOperation_1654082446_0_1_MenuItemsList_GlobalDep), new string[] {
                        "Parameters.MDI_ModuleAvailable_4"});
            ret[5] = new ConstantLabelAttribute("DeviceModelResources",
               "OperationX",
               "cd15d1f5-f50f-bccc-6ea0-67432d623ea1",
               "Operation",
               @"no description available");
            ret[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Totalizer" entry, styled Menuitem, with key "TotalizerX". The key is the
        /// unsuffixed form of the "TotalizerX_3" key used by the first factory.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_Totalizers_1656662337_1854475706_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menuitem);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Totalizers_1656662337_1854475706_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "TotalizerX",
               "cff7f5f7-fbf8-87b2-9fd7-852b383b1067",
               "Totalizer",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Display 2" page set. Along with DisplayPage1, it carries a non-placeholder
        /// description, here "Tooling Page #28.2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_Display_2_1665710045_1202910706_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Display_2_1665710045_1202910706_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "DisplayX_2",
               "ac0cf3b3-f2bf-9888-969c-2a1434332590",
               "Display 2",
               @"Tooling Page #28.2");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "Configuration" page set for the HARTInputConfigurationPage entry. Its label
        /// key and text are both "Configuration", with a constant item list and no dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_HARTInputConfigurationPage_1668385972_1209813798_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInputConfigurationPage_1668385972_1209813798_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "Configuration",
               "432d675b-3665-f30e-1133-1bf4d8fb75b5",
               "Configuration",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        
        
        /// <summary>
        /// Builds the "System units" page set, the last factory in this part of the class. It uses
        /// the standard six-slot Menu layout with key "SystemUnits".
        /// </summary>
        private static DataObjectDecoratorAttributeBase [] Offline_SystemUnitsPage_1683801102_605470556_1_Attrs() {
            DataObjectDecoratorAttributeBase [] ret = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[6];
            ret[0] = new EDDMenuConstraintAttribute();
            ret[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            ret[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.none);
            ret[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SystemUnitsPage_1683801102_605470556_1_MenuItemsList));
            ret[4] = new ConstantLabelAttribute("DeviceModelResources",
               "SystemUnits",
               "a4b3c4b0-faf3-b6d4-e0fb-c57eaba19bd4",
               "System units",
               @"no description available");
            ret[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
    }
}
