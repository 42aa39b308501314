/*
 * Builds the decorator attribute arrays that describe a set of offline-session EDD menus for this
 * device model, with one private static factory method per menu. Each method returns a new array
 * that marks the object as an EDD menu, sets its style (table or tableWindow) and read-only
 * access, names the type that supplies its items, attaches a localizable label, and sets the user
 * level at which the menu is visible. That visibility is checked against the shared static
 * _String_Parameters_LocalUserLevel. Most menus use a constant item list; two build the list
 * dynamically and declare a dependency on a single parameter path. No method touches instance
 * state, so the methods can be called in any order.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DeviceApplicationModules;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.BasicTypes;
using CoDIA.Extension.Frameworks.DataObjects.ActionsAndJobs;
using CoDIA.Extension.Frameworks.DataObjects.ActionsAndJobs.Jobs;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.BasicTypes.BitEnum;
using CoDIA.Extension.Frameworks.DataObjects.BasicTypes.DeviceCharacteristics;
using CoDIA.Extension.Frameworks.DataObjects.BasicTypes.RawData;
using CoDIA.Extension.Frameworks.DataObjects.BasicTypes.UnsignedHex;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects.ActionsAndJobs.Jobs.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.ActionsAndJobs.Methods;
using DeviceModel.HA_11_3A_0201_5x1B;
using CoDIA.Extension.Frameworks.DataObjects.ActionsAndJobs.BasicTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetSessionOfflineMenuContainer : global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.HARTOfflineSessionBase
    {
        /// <summary>
        /// Menu captioned "Operation": a read-only table that takes its items from its own
        /// MenuItemsList type and is visible at Standard level. Its label differs from the
        /// Offline_Operation_ method further down, which is captioned "Totalizer handling". The
        /// method name alone does not tell which caption a menu shows, so check the
        /// ConstantLabelAttribute before changing text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DisplayOperationPage_169684237_1654082446_1_Attrs()
        {
           // A fresh array is built on every call, so a caller that edits the returned array
           // cannot change the attributes another menu or a later call receives. The label
           // arguments are, in order: resource set, resource key, identifier, readable text and
           // description.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayOperationPage_169684237_1654082446_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "OperationX", "0e421524-15d7-80a8-a2d6-c683cecfc6f1", "Operation", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Predefined". Unlike most menus here, it carries NotPrintableAttribute
        /// and needs StandardExtended visibility instead of Standard. The same pair appears on the
        /// PlantFormulas and CoatingPropertiesPage menus, so a change to one of these three should
        /// be checked against the other two.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SpecialFormulas_173873252_324958438_1_Attrs()
        {
           // The not-printable flag is just one more entry in the array. Removing that entry is
           // the only change needed to drop it, and the other attributes stay as they are.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new NotPrintableAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_SpecialFormulas_173873252_324958438_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "Predefined", "a0c99ab8-f8ea-d4d1-ca0a-be8fa48e7f63", "Predefined", "no description available"),
               new UserLevelValidityAttribute(Visibility.StandardExtended, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Sensor adjustment". It uses the tableWindow style instead of table, but
        /// otherwise follows the common constant-list, read-only, Standard-visibility pattern.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustment_176192172_1645818079_1_Attrs()
        {
           // Access is ReadOnly, as in every menu in this file.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustment_176192172_1645818079_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "270f3219-3948-35c0-cf0e-e0c19c758ad3", "Sensor adjustment", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Sensor" in table style at Standard level. It has the same shape as the
        /// DiagConfigConfigPage menu captioned "Configuration", and the two differ only in
        /// item-list type and label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DiagConfigSensorPage_179405395_672244097_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagConfigSensorPage_179405395_672244097_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "Sensor", "acceb9ac-c2b4-82a7-af00-be99cccbbad9", "Sensor", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Display", one of the two menus here whose item list is dynamic.
        /// DynamicEDDMenuValueListAttribute receives the item-list type and two bool arrays, each
        /// with two entries, all false. The paired DependencyAttribute names a GlobalDep type and
        /// the single parameter path "Parameters.MDI_ModuleAvailable_4", declaring that this menu's
        /// item list depends on that parameter.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DisplayExpert_203433788_1354255253_1_Attrs()
        {
           // The dependency path is a string literal, so renaming the referenced parameter will
           // not cause a compile error here. The string has to be kept in step by hand, and so
           // does the matching GlobalDep type.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new DynamicEDDMenuValueListAttribute(typeof(Offline_DisplayExpert_203433788_1354255253_1_MenuItemsList), new bool[]{false, false}, new bool[]{false, false}),
               new DependencyAttribute(typeof(Offline_DisplayExpert_203433788_1354255253_1_MenuItemsList_GlobalDep), new string[]{"Parameters.MDI_ModuleAvailable_4"}),
               new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "9ad799e8-dbfb-d2e4-d0c3-a57131352466", "Display", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Simulation 3", in table style at Standard level. Its description
        /// argument is not the "no description available" placeholder that most menus here use; the
        /// Simulation 2 menu carries the same description text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SimulationPage3_232086691_396879129_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_SimulationPage3_232086691_396879129_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "SimulationX_3", "0102bcb9-f4d0-b7d4-dfd0-b99a9fa29ac0", "Simulation 3", "Tooling Page #103.1"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Device information", in tableWindow style with a constant item list at
        /// Standard level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DeviceInfoExpert_233893268_2062307054_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfoExpert_233893268_2062307054_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX", "0f153409-4010-3423-281a-d6a6907f8cc0", "Device information", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Diagnostic handling", although the method name says event handling. It
        /// uses table style, a constant list and Standard visibility.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_EventHandlingPage_234410917_414131171_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_EventHandlingPage_234410917_414131171_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "DiagnosticHandling", "e3062215-2f34-241a-26f3-c7b8d89c92d6", "Diagnostic handling", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Totalizer handling", in tableWindow style. The method name suggests a
        /// general operation menu; the label is what the code actually sets.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Operation_241654728_1654082446_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_Operation_241654728_1654082446_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "TotalizerHandling", "370205e0-f2c7-9d9a-aba9-928f9c9590f3", "Totalizer handling", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Information", in tableWindow style with a constant item list at Standard
        /// level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInfo_257645326_856299787_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInfo_257645326_856299787_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "InformationX", "dbfe03dd-c0d6-8ca1-acc2-30200c411c7c", "Information", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Inventory counter". It is the only menu in this file set to
        /// Visibility.Virtual; every other menu uses Standard or StandardExtended.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_InventoryCounterPage_310972542_1963813280_1_Attrs()
        {
           // Apart from the Virtual visibility, this array has the same attributes in the same
           // order as the other constant-list table menus.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_InventoryCounterPage_310972542_1963813280_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "InventoryCounter", "21413c37-e53d-0b0f-262c-3d82d1e3ae01", "Inventory counter", "no description available"),
               new UserLevelValidityAttribute(Visibility.Virtual, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Pulse/frequency/switch output 1", the second dynamic menu. Its two bool
        /// arrays hold one entry each, against two in the Display menu. Its dependency names the
        /// parameter path "Parameters.PulseFrequencyState_ActInstance" through its own GlobalDep
        /// type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_PFSOutputSelection_312763988_1121424190_1_Attrs()
        {
           // As with the Display menu, the parameter path is a plain string. It must match the
           // parameter it names, or the dependency no longer points at that parameter.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new DynamicEDDMenuValueListAttribute(typeof(Offline_PFSOutputSelection_312763988_1121424190_1_MenuItemsList), new bool[]{false}, new bool[]{false}),
               new DependencyAttribute(typeof(Offline_PFSOutputSelection_312763988_1121424190_1_MenuItemsList_GlobalDep), new string[]{"Parameters.PulseFrequencyState_ActInstance"}),
               new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "83b1b47c-4e27-0ce8-3f5f-4c2f24f6ba52", "Pulse/frequency/switch output 1", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Simulation 2". It matches Simulation 3 in style, access, visibility and
        /// description, and differs only in item-list type, resource key, identifier and label
        /// text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SimulationPage2_343566690_396879129_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_SimulationPage2_343566690_396879129_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "SimulationX_2", "0101bcb9-f4d0-b7d4-dfcf-b99a9fa29ac0", "Simulation 2", "Tooling Page #103.1"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Formulas", in tableWindow style. It shares the NotPrintableAttribute
        /// plus StandardExtended combination with the "Predefined" and "Coating" menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulas_324958438_1354255253_1_Attrs()
        {
           // NotPrintableAttribute sits second in the array, right after the menu constraint, just
           // as in the other two not-printable menus.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new NotPrintableAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulas_324958438_1354255253_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "Formulas", "7fcdc6dd-e209-c0e0-d9ce-8d983423226e", "Formulas", "no description available"),
               new UserLevelValidityAttribute(Visibility.StandardExtended, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Configuration", in table style at Standard level, paired in shape with
        /// the "Sensor" diagnostic page.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DiagConfigConfigPage_343683031_672244097_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagConfigConfigPage_343683031_672244097_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "Configuration", "22411b21-2c14-faa7-a2f9-a3a3ccbeb4ce", "Configuration", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Empty pipe detection", in tableWindow style with a constant item list at
        /// Standard visibility.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetection_154751816_1142674156_1_Attrs()
        {
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.tableWindow),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_EmptyPipeDetection_154751816_1142674156_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "EmptyPipeDetection", "fb2a0c13-1429-f910-315a-3ec4e3d874d8", "Empty pipe detection", "no description available"),
               new UserLevelValidityAttribute(Visibility.Standard, _String_Parameters_LocalUserLevel)};
        }
        /// <summary>
        /// Menu captioned "Coating", in table style. It is not printable and is visible only from
        /// StandardExtended level, like the "Predefined" and "Formulas" menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CoatingPropertiesPage_161936126_1635201968_1_Attrs()
        {
           // The resource key here differs from the readable text "Coating". Lookups go through
           // the key and the identifier, so changing only the readable text leaves the lookup path
           // unchanged.
           return new DataObjectDecoratorAttributeBase[] { 
               new EDDMenuConstraintAttribute(),
               new NotPrintableAttribute(),
               new ConstantEDDMenuStyleAttribute(
                        EnumMenuStyle.table),
               new ConstantEDDMenuAccessAttribute(
                        EnumMenuMethodAccess.ReadOnly),
               new ConstantEDDMenuValueListAttribute(typeof(Offline_CoatingPropertiesPage_161936126_1635201968_1_MenuItemsList)),
               new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Coating", "a3a28218-3816-eb10-1f36-0915eb30257e", "Coating", "no description available"),
               new UserLevelValidityAttribute(Visibility.StandardExtended, _String_Parameters_LocalUserLevel)};
        }
    }
}
