/*
 * Builds the fixed attribute set that describes each of eighteen menus of the online HART session:
 * a menu constraint, a display style, read access, the type that lists the menu's items, a
 * resource-backed label and a user-level rule. Each private static method allocates a new array on
 * every call, fills it slot by slot with constant values and returns it, so no two callers ever
 * share one array. Three menus also carry a NotPrintableAttribute, which makes their arrays seven
 * long and moves each later slot one index down. The methods read no instance state, so the one
 * value they all share, _String_Parameters_LocalUserLevel, has to be static or constant for these
 * static methods to compile.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using System.Resources;
    using CoDIA.Extension.BasicDataTypes;
    using CoDIA.BasicDataTypes;
    using CoDIA.Extension.DataSets.Framework;
    using CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using CoDIA.Extension.Frameworks.EDDDataObjects;
    using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using CoDIA.Extension.EDDDataTypes;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using CoDIA.Extension.Frameworks.DataObjects.Framework;
    using CoDIA.Extension.DataSets.ProtocolSpecific.HART;
    using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Container;
    using CoDIA.Frameworks.DeviceApplicationModules.DataSets.Framework;
    using CoDIA.Frameworks.DeviceApplicationModules.DataSets.DataSupplierFramework;
    
    
    public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase {

        // Menu Measured Values:
        private static DataObjectDecoratorAttributeBase[] Online_MeasuredValuesExpert_470353988_1828870972_1_Attrs() {

            // The length 6 must match the six slots written below, indices 0 to 5. Writing a
            // seventh attribute without growing the array throws IndexOutOfRangeException at index
            // 6. Growing the array without filling the new slot leaves a null entry at the end of
            // the returned array.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MeasuredValuesExpert_470353988_1828870972_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "MeasuredValueX", "09f70c40-4834-f17b-d3d3-cecbe8c7acd0", "Measured values", "no description available");

            // The first argument here is 1. Across this file the menus pass 1, 2, 3, 4 or 5, each
            // together with the same _String_Parameters_LocalUserLevel field. In every method the
            // user-level rule sits in the last slot.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            // The array was created inside this call, so a caller that edits or reorders it
            // changes nothing that a later call returns.
            return _attributes;
        }

        // Menu Plant_formulas:
        private static DataObjectDecoratorAttributeBase[] Online_PlantFormulas_474537245_324958438_1_Attrs() {

            // Seven slots rather than six, because NotPrintableAttribute takes index 1. Style,
            // access, item list, label and user level therefore sit at 2 to 6 instead of 1 to 5.
            // Code that reads a slot by fixed index must allow for this shift.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[7];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // Only three menus in this file set this attribute: Plant_formulas, Input_simulation
            // and amp_Adjustment_page. Those three are also the only menus here whose user-level
            // argument is 4 or higher.
            _attributes[1] = new NotPrintableAttribute();

            // insert defined style
            _attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_PlantFormulas_474537245_324958438_1_MenuItemsList));

            // insert label
            _attributes[5] = new ConstantLabelAttribute("DeviceModelResources", "Formulas", "dfc6f50f-fb19-ba98-a14d-442d34261075", "Formulas", "no description available");

            // The argument is 4 here. Plant_formulas and amp_Adjustment_page are the two menus in
            // this file that pass 4.
            _attributes[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);

            // The returned array has seven entries, with no null slots, because every index from 0
            // to 6 was assigned above.
            return _attributes;
        }

        // Menu PFS_Output_page_Expert:
        private static DataObjectDecoratorAttributeBase[] Online_PFSOutputPageExpert_476010285_1292735780_1_Attrs() {

            // This menu uses the same six-slot layout as Measured Values. It differs in style,
            // emsBridgingMenu instead of emsData, in its item-list type and in its label. Ten of
            // the eighteen menus here use emsBridgingMenu and eight use emsData.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_PFSOutputPageExpert_476010285_1292735780_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "Settings", "b5be94c6-cbcd-64db-bfe3-cbd2a592a4ea", "Settings", "no description available");

            // The label key "Settings" and its text are given only by this call. Renaming the
            // method or the item-list type leaves the shown label unchanged, and changing the
            // label needs an edit here.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            // The returned array holds six attributes, in the same order as every other six-slot
            // menu in this file.
            return _attributes;
        }

        // Menu PFS_Output_Selection:
        private static DataObjectDecoratorAttributeBase[] Online_PFSOutputSelection_479315506_312763988_1_Attrs() {

            // PFS_Output_Selection has the same style, access and user level as
            // PFS_Output_page_Expert above. Only the item-list type and the label set the two
            // menus apart.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_PFSOutputSelection_479315506_312763988_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput", "1f290147-256c-0c62-3564-0805f6f9245f", "Pulse/frequency/switch output", "no description available");

            // This is user level 1, like eleven other menus in this file.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu Input_simulation:
        private static DataObjectDecoratorAttributeBase[] Online_InputSimulation_497340733_1594876506_1_Attrs() {

            // Seven slots again, for the NotPrintableAttribute at index 1. The other six
            // attributes follow it in the same order as in the six-slot menus.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[7];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // This marks Input_simulation as not printable, the same way as Plant_formulas and
            // amp_Adjustment_page.
            _attributes[1] = new NotPrintableAttribute();

            // insert defined style
            _attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_InputSimulation_497340733_1594876506_1_MenuItemsList));

            // insert label
            _attributes[5] = new ConstantLabelAttribute("DeviceModelResources", "InputSimulation", "1a2822f0-ea08-cee7-cf96-abadac9682e1", "Input simulation", "no description available");

            // The argument is 5, the largest first argument in this file. No other menu here uses
            // it.
            _attributes[6] = new UserLevelValidityAttribute(5, _String_Parameters_LocalUserLevel);

            // Returns all seven attributes built above, indices 0 through 6.
            return _attributes;
        }

        // Menu Event_log_book:
        private static DataObjectDecoratorAttributeBase[] Online_EventLogBook_512968527_862378087_1_Attrs() {

            // Event_log_book uses the emsData style. Apart from its item-list type and label, its
            // array matches Measured Values slot for slot.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_EventLogBook_512968527_862378087_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "EventLogbook", "bacbe50e-0ddb-96a1-90b0-bb9f2c2a1a9c", "Event logbook", "no description available");

            // The user-level argument is 1, the value used by most menus in this file.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu Display_1:
        private static DataObjectDecoratorAttributeBase[] Online_Display_1_559235389_1202910706_1_Attrs() {

            // Display_1 follows the common six-slot bridging-menu layout.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Display_1_559235389_1202910706_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "DisplayX_1", "e0b4dcc2-d8b8-806e-2d3d-3f3a34493cb0", "Display 1", "Tooling Page #28.1");

            // The label call above is the only one in this file whose last argument is not "no
            // description available"; it passes "Tooling Page #28.1" instead. The user level that
            // follows is the usual 1.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu HART_Output_Output_page:
        private static DataObjectDecoratorAttributeBase[] Online_HARTOutputOutputPage_563333717_1490216632_1_Attrs() {

            // HART_Output_Output_page is a bridging menu. Its label key is "HARTOutputX" with the
            // text "HART output", so the key does not repeat the menu name.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTOutputOutputPage_563333717_1490216632_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "HARTOutputX", "282e2c09-d8da-92ab-cfa9-82a29b7bb2ea", "HART output", "no description available");

            // The argument is 1, the same as the other HART menu, HART_Config.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu Empty_pipe_detection_Selection:
        private static DataObjectDecoratorAttributeBase[] Online_EmptyPipeDetectionSelection_563428578_1121424190_1_Attrs() {

            // Empty_pipe_detection_Selection uses emsData. It differs from Calibration,
            // System_units and HART_Config only in its item-list type and its label.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_EmptyPipeDetectionSelection_563428578_1121424190_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "EmptyPipeDetection", "a7bd3578-7a17-ec1b-fbf5-1203fd00f063", "Empty pipe detection", "no description available");

            // The argument is 1. Like every other menu here, the rule is paired with
            // _String_Parameters_LocalUserLevel.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu HART_Config:
        private static DataObjectDecoratorAttributeBase[] Online_HARTConfig_571315688_856299787_1_Attrs() {

            // HART_Config is labelled under the key "Configuration". Any lookup by label key will
            // therefore find "Configuration", not "HART_Config".
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTConfig_571315688_856299787_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "Configuration", "e2e2e1f6-dad7-86aa-9eb9-8521192049ab", "Configuration", "no description available");

            // The argument is 1.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            // Returns the six-element array. The item list it names is HART_Config's own
            // MenuItemsList type, bound through typeof at compile time.
            return _attributes;
        }

        // Menu HeartbeatVerificationResult:
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatVerificationResult_587063184_821744891_1_Attrs() {

            // HeartbeatVerificationResult and HeartbeatMonitoringResult share user level 2 but
            // differ in style. This one uses emsBridgingMenu, while the monitoring menu uses
            // emsData.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatVerificationResult_587063184_821744891_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "VerificationResults", "bce23d70-6835-e813-0016-1beb0e05205b", "Verification results", "no description available");

            // The argument is 2. Only the two heartbeat result menus use this value in this file.
            _attributes[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);

            // Returns the six attributes built above.
            return _attributes;
        }

        // Menu Calibration:
        private static DataObjectDecoratorAttributeBase[] Online_Calibration_588563044_1828870972_1_Attrs() {

            // Calibration uses emsData and read access. Its label key and text are both
            // "Calibration".
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Calibration_588563044_1828870972_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "Calibration", "c5ddec08-eed3-88aa-9db3-a53330173b8e", "Calibration", "no description available");

            // The argument is 1.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu Sensor_Adjustment_Expert_page:
        private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustmentExpertPage_593382011_732696324_1_Attrs() {

            // Sensor_Adjustment_Expert_page is a bridging menu at user level 1. Its label key,
            // "SensorAdjustment", drops the "Expert_page" part of the menu name.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustmentExpertPage_593382011_732696324_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "42585b75-1a35-f01e-1d0c-1d0d0933d0c4", "Sensor adjustment", "no description available");

            // The argument is 1.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu System_units:
        private static DataObjectDecoratorAttributeBase[] Online_SystemUnits_605470556_1645818079_1_Attrs() {

            // System_units uses the data style. Its item list is given through typeof, so renaming
            // or removing Online_SystemUnits_605470556_1645818079_1_MenuItemsList breaks
            // compilation here rather than failing at run time.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SystemUnits_605470556_1645818079_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "cff5f818-f1ce-7aa6-9ac8-bc42321a3d82", "System units", "no description available");

            // The argument is 1.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            // Returns a fresh six-element array, like every other six-slot method in this file.
            return _attributes;
        }

        // Menu Sensor_properties:
        private static DataObjectDecoratorAttributeBase[] Online_SensPropertiesPage_609670868_1635201968_1_Attrs() {

            // The method name says SensPropertiesPage, while the comment above calls the menu
            // Sensor_properties and the label key is "Properties". Searches must use the name that
            // the code actually holds.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensPropertiesPage_609670868_1635201968_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "Properties", "24a8b4dd-cccd-c1a4-cff2-d9c9a478a5d7", "Properties", "no description available");

            // The argument is 3, and only this menu uses it. It sits between the heartbeat menus
            // at 2 and Plant_formulas and amp_Adjustment_page at 4.
            _attributes[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);

            // Returns the six attributes built above.
            return _attributes;
        }

        // Menu amp_Adjustment_page:
        private static DataObjectDecoratorAttributeBase[] Online_AmpAdjustmentPage_628538981_96644608_1_Attrs() {

            // The third seven-slot menu. Because of the NotPrintableAttribute at index 1, its
            // label sits at index 5 and its user-level rule at index 6.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[7];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            _attributes[1] = new NotPrintableAttribute();

            // insert defined style
            _attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsBridgingMenu);

            // insert defined access
            _attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_AmpAdjustmentPage_628538981_96644608_1_MenuItemsList));

            // insert label
            _attributes[5] = new ConstantLabelAttribute("DeviceModelResources", "Adjustment", "b7b7b6f4-dc09-a9da-d6e3-d8a5738c3577", "Adjustment", "no description available");

            // The argument is 4, the same as Plant_formulas, the other non-printable bridging
            // menu.
            _attributes[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);

            // Returns all seven attributes.
            return _attributes;
        }

        // Menu HeartbeatMonitoringResult:
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatMonitoringResult_668291252_1278170632_1_Attrs() {

            // HeartbeatMonitoringResult is labelled under the key "MonitoringStatus" with the text
            // "Monitoring results". The key, the text and the method name all differ from one
            // another.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatMonitoringResult_668291252_1278170632_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "MonitoringStatus", "4a653240-403a-0a0c-f81f-0a07f92ab918", "Monitoring results", "no description available");

            // The argument is 2, matching HeartbeatVerificationResult.
            _attributes[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);

            return _attributes;
        }

        // Menu Diagnostic_config:
        private static DataObjectDecoratorAttributeBase[] Online_DiagnosticConfig_672244097_1342548974_1_Attrs() {

            // Diagnostic_config uses emsData and read access, like the other data-style menus. Its
            // label key is "DiagnosticEventCategory", not a form of the menu name.
            DataObjectDecoratorAttributeBase[] _attributes = new DataObjectDecoratorAttributeBase[6];

            // insert constraint attribute
            _attributes[0] = new EDDMenuConstraintAttribute();

            // insert defined style
            _attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.emsData);

            // insert defined access
            _attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.emmaRead);

            // insert remote value list
            _attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DiagnosticConfig_672244097_1342548974_1_MenuItemsList));

            // insert label
            _attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticEventCategory", "311b1a1c-3f44-3334-324a-1b189d879eba", "Diagnostic event category", "no description available");

            // The argument is 1.
            _attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

            // Returns the six-element array. Every one of the eighteen methods ends the same way,
            // with no shared cache, so each call allocates anew.
            return _attributes;
        }
    }
}
