/*
 * Builds the decorator attribute arrays that describe menus, pages and records in the online
 * device model's menu tree. Each array carries a constraint marker, a display style, an access
 * kind, the type that lists the entry's items and a localized label, and most also carry a
 * user-level validity rule. Every static method allocates a new array, fills fixed slots in order
 * and returns it, so each call hands back fresh attribute instances. The methods share no state
 * except the class member _String_Parameters_LocalUserLevel, which every six- and seven-slot
 * method passes. Most use one six-slot layout; the burst message records and the min/max menu
 * differ.
 */
using CoDIA.BasicDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Container;
using CoDIA.Extension.Frameworks.DataObjects.DataModel;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.Platform;
using CoDIA.Extension.Frameworks.EDDDataObjects.Registration;
using CoDIA.Extension.Interfaces.DataObjects.Attributes;
using CoDIA.Extension.Interfaces.DataObjects.Container;
using CoDIA.Extension.Interfaces.DataObjects.DataModel;
using CoDIA.Extension.Interfaces.DataObjects.DependencyAndRules;
using CoDIA.Extension.Interfaces.DataObjects.ProtocolSpecific.HART.DDStandardDataTypes;
using CoDIA.Extension.Interfaces.DataObjects.ProtocolSpecific.HART.DDStandardDataTypes.Enums;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOnlineMenuContainer : HARTOnlineDeviceModelBase
    {
        /// <summary>
        /// Describes the HART output menu as a menu or group whose entries come from a fixed item
        /// list type. The slot order here is the same in every six-slot method below. Adding an
        /// attribute without growing the array length makes the extra assignment throw
        /// IndexOutOfRangeException at run time.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HARTOutput_856299787_1342548974_1_Attrs() {
            // The length 6 matches the six assignments exactly. A larger length would return
            // trailing null slots, and anything reading the array would have to cope with them.
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            // Slot 0 is always the menu constraint marker, in every method here, including the
            // five-slot records.
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            // MenuOrGroup is the style for plain menus. The test point, verification result and
            // burst configuration methods use Page instead, and the burst message methods use
            // Record.
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            // Every method here uses the EDDMenu access kind, so style and item list are what set
            // the entries apart.
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            // The item list is passed as a type, not an instance. Most methods use this constant
            // value list attribute; only the min/max menu uses the dynamic variant with flag
            // arrays.
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_HARTOutput_856299787_1342548974_1_MenuItemsList));
            // The label uses the DeviceModelResources set with key HARTOutputX, an identifier
            // string, the literal text "HART output" and the description text "no description
            // available".
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "HARTOutputX", "bfdad9de-d3d7-93ab-a59d-182219016b8a", "HART output", "no description available");
            // Passes level 1 together with the shared member _String_Parameters_LocalUserLevel.
            // Level 1 is the value most menus here pass.
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the test points page. It differs from the HART output menu only in its Page
        /// style, its item list type, its label and the level given to the validity rule.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TestPointsPage_862543935_235662438_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            // Page style here, unlike the MenuOrGroup used by the HART output, application and
            // module menus.
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_TestPointsPage_862543935_235662438_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "Testpoints", "b4e6d8e5-020c-c4d2-97be-adb338003a6a", "Testpoints", "no description available");
            // Level 3 here, also passed by the sensor electronic module and mainboard module
            // menus. Most others pass 1, and verification results pass 2.
            decoratorAttrs[5] =  new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the application menu with the same six-slot layout and level 1 as the HART
        /// output menu. Only the item list type and the label differ.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_Application_882533553_2144664700_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_Application_882533553_2144664700_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "Application", "c3ecf00b-f5c5-81ac-99af-b33b31172a8e", "Application", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the min/max values menu, the only seven-slot array here. A dynamic item list
        /// and a dependency are added, which moves the label to slot 5 and the validity rule to
        /// slot 6. Code that reads attributes by fixed index would find different types here than
        /// in the six-slot methods.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MinMaxValues_882679735_2062307054_1_Attrs() {
            // Seven slots to match the seven assignments below. Removing the dependency would need
            // the length cut to 6 and the later slots renumbered.
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[7];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            // Uses the dynamic value list attribute. It takes the item list type plus two
            // three-element bool arrays, both set to true, true, false. Each array literal
            // declares its size 3, so changing the number of initializers without changing the
            // size fails to compile.
            decoratorAttrs[3] =  new DynamicEDDMenuValueListAttribute(typeof(Online_MinMaxValues_882679735_2062307054_1_MenuItemsList), new bool[3] { true, true, false }, new bool[3] { true, true, false });
            // Links the global dependency type to one parameter path,
            // "Parameters.MID_TemperatureSensorType_1", given as a one-element string array. The
            // path is a plain string, so renaming the parameter elsewhere is not caught at compile
            // time.
            decoratorAttrs[4] =  new DependencyAttribute(typeof(Online_MinMaxValues_882679735_2062307054_1_MenuItemsList_GlobalDep), new string[1] { "Parameters.MID_TemperatureSensorType_1" });
            // Label key MinMaxValuesX with text "Min/max values", placed at slot 5 because of the
            // two extra attributes before it.
            decoratorAttrs[5] =  new ConstantLabelAttribute("DeviceModelResources", "MinMaxValuesX", "ceccef04-edf0-998a-93b4-b09a85674458", "Min/max values", "no description available");
            decoratorAttrs[6] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// First of three totalizer menus, with suffixes 1 to 3. They share the six-slot layout,
        /// the MenuOrGroup style and level 1, and differ only in item list type, resource key,
        /// identifier string and label text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounter_902103066_1645818079_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounter_902103066_1645818079_1_MenuItemsList));
            // Each totalizer has its own key, TotalizerX_1 to TotalizerX_3, and its own identifier
            // string, so each one resolves a separate label.
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "35122735-2d0c-987e-a4f1-d0eec8bdabd6", "Totalizer 1", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Second totalizer; same as the first apart from the _2 item list type and the label
        /// "Totalizer 2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounter_902103066_1645818079_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounter_902103066_1645818079_2_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "35122735-2d0d-987e-a4f1-d0eec8bdabd6", "Totalizer 2", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Third totalizer; same as the first apart from the _3 item list type and the label
        /// "Totalizer 3".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounter_902103066_1645818079_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounter_902103066_1645818079_3_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "35122735-2d0e-987e-a4f1-d0eec8bdabd6", "Totalizer 3", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the verification results page in Page style. It is the only method here that
        /// passes level 2 to the validity rule.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatVerificationResultExpert_903610764_1422363970_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatVerificationResultExpert_903610764_1422363970_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "VerificationResults", "889e5fa6-88e6-88ac-b750-3efb07f3f135", "Verification results", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// First of three burst configuration pages, each followed by a burst message record method
        /// with the same suffix. All three pages pass the same key BurstConfiguration_1, the same
        /// identifier and the text "Burst configuration 1", so they show the same label while
        /// listing different item types.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigXPage_937555571_1762106666_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfigXPage_937555571_1762106666_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "2620ee37-473f-ef16-1d13-2522eb9380e6", "Burst configuration 1", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes a burst message as a Record-style entry. Record methods allocate only five
        /// slots and set no user-level validity attribute, unlike the pages that precede them.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_Record_BurstMessage_422542104_937555571_1_Attrs() {
            // Five slots: constraint, style, access, item list and label. Adding a validity rule
            // here would need the length raised to 6.
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[5];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Record);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_Record_BurstMessage_422542104_937555571_1_MenuItemsList));
            // All three record methods pass this same label: key BurstMessageX, the text "Burst
            // message @1" kept as written, and the description "Record" instead of "no description
            // available".
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record");
            return decoratorAttrs;
        }

        /// <summary>
        /// Second burst configuration page. It is identical to the first except for its item list
        /// type with suffix _2, and it keeps the same label and level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigXPage_937555571_1762106666_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfigXPage_937555571_1762106666_2_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "2620ee37-473f-ef16-1d13-2522eb9380e6", "Burst configuration 1", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Second burst message record. Only its _2 item list type differs from the first record.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_Record_BurstMessage_422542104_937555571_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[5];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Record);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_Record_BurstMessage_422542104_937555571_2_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record");
            return decoratorAttrs;
        }

        /// <summary>
        /// Third burst configuration page. Only its _3 item list type differs from the other two
        /// pages.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigXPage_937555571_1762106666_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfigXPage_937555571_1762106666_3_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "2620ee37-473f-ef16-1d13-2522eb9380e6", "Burst configuration 1", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Third burst message record. Only its _3 item list type differs from the other records.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_Record_BurstMessage_422542104_937555571_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[5];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Record);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_Record_BurstMessage_422542104_937555571_3_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record");
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the low flow cut off menu with the common six-slot layout, MenuOrGroup style
        /// and level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_LowFlowCutoff_956782817_1142674156_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_LowFlowCutoff_956782817_1142674156_1_MenuItemsList));
            // Label key LowFlowCutoff with text "Low flow cut off".
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "87e7d10f-0bdc-baa4-a48c-b5b87a849d7a", "Low flow cut off", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the sensor electronic module menu. It passes level 3, like the test points
        /// page and the mainboard module menu.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ModuleISM_978562732_2062307054_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_ModuleISM_978562732_2062307054_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "SensorElectronicModule", "34494c3a-a2d2-869a-a0bf-ad9ea0ac9ceb", "Sensor electronic module", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the mainboard module menu with the same layout and level 3 as the sensor
        /// electronic module menu. Only the item list type and the label differ.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ModuleMainboard_984944385_2062307054_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_ModuleMainboard_984944385_2062307054_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "ModuleMainboard", "012418f1-e901-c5dd-c7ad-8b929e8b8ec1", "Mainboard module", "no description available");
            decoratorAttrs[5] =  new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }

        /// <summary>
        /// Describes the process variable adjustment menu with the common six-slot layout and level
        /// 1. A new menu added here should follow the same pattern: allocate the exact length, fill
        /// slots in the same order, then return the array.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ProcessVariablesAdjustment_995442909_732696324_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttrs = new DataObjectDecoratorAttributeBase[6];
            decoratorAttrs[0] =  new EDDMenuConstraintAttribute();
            decoratorAttrs[1] =  new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.MenuOrGroup);
            decoratorAttrs[2] =  new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenu);
            decoratorAttrs[3] =  new ConstantEDDMenuValueListAttribute(typeof(Online_ProcessVariablesAdjustment_995442909_732696324_1_MenuItemsList));
            decoratorAttrs[4] =  new ConstantLabelAttribute("DeviceModelResources", "ProcessVariableAdjustment", "aeb9d1d9-9e8a-6312-12f1-0b0f00f6338b", "Process variable adjustment", "no description available");
            // Level 1 again, matching the HART output, application, totalizer, burst configuration
            // and low flow menus.
            decoratorAttrs[5] =  new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return decoratorAttrs;
        }
    }
}
