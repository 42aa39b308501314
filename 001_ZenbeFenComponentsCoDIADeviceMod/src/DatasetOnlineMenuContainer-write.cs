/*
 * Builds the attribute sets that describe each online menu of the DatasetOnlineMenuContainer
 * partial class, one private static factory per menu. Each factory returns a new array made of a
 * menu constraint, a fixed menu style, full method access, the nested item-list type, a
 * resource-backed label and a user-level validity tied to the shared
 * _String_Parameters_LocalUserLevel member. The Display and DisplaySetup menus differ from the
 * rest. They swap the constant item list for a dynamic one and add a dependency on the parameter
 * path "Parameters.MDI_ModuleAvailable_4". The factories read no mutable state and call each other
 * nowhere, so they can run in any order.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.BuiltInTypes;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Variables;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.BuiltInTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.DeviceServiceContainers;
using CoDIA.Extension.Frameworks.EDDDataObjects.Variables;
using CoDIA.Frameworks.DataObjects.BuiltInTypes;
using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
    {
        #region Method online

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_HARTInputSelection_1004902476_1121424190_1_Attrs()
        {
            // A new array is built on every call, so no two callers share one instance. The
            // explicit size 6 must equal the number of initializer entries, or C# rejects the
            // array creation at compile time, so adding or removing an attribute means changing
            // the size too. This menu uses LightMenu style and passes its item list as a Type
            // through typeof rather than as an instance.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_HARTInputSelection_1004902476_1121424190_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "10b998c6-d2c5-b1c0-a6d2-a2918168ace3", "HART input", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_ProcessAdjustmentPage_1005184094_995442909_1_Attrs()
        {
            // This factory has the same six-entry order as the others: constraint, style, access,
            // item list, label, user level. It differs only in Report style, its own item-list
            // type and the ProcessVariableAdjustment label key, whose identifier string and
            // literal texts are passed to ConstantLabelAttribute unchanged.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_ProcessAdjustmentPage_1005184094_995442909_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ProcessVariableAdjustment", "4d822243-3440-f808-0b42-3e4c2f224a53", "Process variable adjustment", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_SystemUnitsExpert_1012299316_1828870972_1_Attrs()
        {
            // The first UserLevelValidityAttribute argument is a literal level and the second is
            // the shared _String_Parameters_LocalUserLevel member. Here, as in every factory
            // except MessageNumbers, the level is 1 against that same member.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_SystemUnitsExpert_1012299316_1828870972_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "27acbeda-a408-b2e2-e105-dca88f83a5cf", "System units", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_ExternalCompensationPage_1016403727_2037851406_1_Attrs()
        {
            // The typeof argument must name an existing nested type or the code will not compile.
            // Each item-list type carries the method's own name prefix, so renaming this factory's
            // menu means renaming that type and this reference together.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_ExternalCompensationPage_1016403727_2037851406_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ExternalCompensation", "b328212f-3d10-051a-fe1c-1f2422f9487a", "External compensation", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_OperationPage_1052841566_241654728_1_Attrs()
        {
            // This is a Report-style page with the OperationX label key. Only the style, the
            // item-list type and the label arguments vary from the other six-entry Report
            // factories, so a change to the shared pattern has to be repeated in each of them.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_OperationPage_1052841566_241654728_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "OperationX", "dcd0d1f6-07f6-c29f-9fb7-9d3134163d6f", "Operation", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_SetupPage_1072054479_1121424190_1_Attrs()
        {
            // The Setup page follows the six-entry Report pattern with the SetupX key. The access
            // value is FullAccess here, as it is in every factory in this region.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_SetupPage_1072054479_1121424190_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "SetupX", "e9ede0b9-5e62-2038-2e50-3544334d3a94", "Setup", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_SimulationExpert_1119281749_2062307054_1_Attrs()
        {
            // This menu uses LightMenu style, like HARTInputSelection, SystemUnitsExpert,
            // ProcessValues, HARTInput, Display and DisplaySetup. The remaining factories use
            // Report.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationExpert_1119281749_2062307054_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "SimulationX", "aeb2b4a9-05f3-bde3-e5e7-9ba8a28b99ca", "Simulation", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_LowFlowCutOffSelection_1121630497_1652693260_1_Attrs()
        {
            // This is a Report-style page labelled through the LowFlowCutoff key. It has no
            // dependency attribute, so its item list is the constant one named by typeof.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_LowFlowCutOffSelection_1121630497_1652693260_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "f136fd27-3e3f-db02-9eaa-d0ceacd0ba11", "Low flow cut off", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_EventLogBookExpertPage_1131976728_178815115_1_Attrs()
        {
            // The event logbook page has Report style, level 1 and the EventLogbook key. Its fifth
            // label argument, like most here, is the literal "no description available".
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_EventLogBookExpertPage_1131976728_178815115_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "EventLogbook", "16f31b47-3916-98a5-96df-cec2c2c7bce8", "Event logbook", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_ProcessValues_1135896965_1854475706_1_Attrs()
        {
            // This LightMenu uses the ProcessVariables key. The same key appears again in
            // ProcessValuesExpertPage with a different identifier string and Report style, so the
            // two menus share a resource key but are told apart by the third label argument.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_ProcessValues_1135896965_1854475706_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "0047cd18-0207-b3a8-a7a4-a6ac9179a3dd", "Process variables", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_SimulationExpertPage3_1150010538_1119281749_1_Attrs()
        {
            // This factory is the only one here whose fifth label argument is something other than
            // "no description available". The text is passed as given.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationExpertPage3_1150010538_1119281749_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "SimulationX_3", "1d1d2816-3631-beaa-a9cb-bcd4d592c3d4", "Simulation 3", "Tooling Page #103.1"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_Display_1153713834_1654082446_1_Attrs()
        {
            // Seven entries instead of six: DynamicEDDMenuValueListAttribute replaces the constant
            // list and takes two bool arrays, here each holding one false. A DependencyAttribute
            // then pairs the _GlobalDep type with the single path
            // "Parameters.MDI_ModuleAvailable_4", declaring that the item list depends on that
            // parameter. DisplaySetup keeps its two arrays equal in length to each other as well.
            return new DataObjectDecoratorAttributeBase[7]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new DynamicEDDMenuValueListAttribute(
                    typeof(Online_Display_1153713834_1654082446_1_MenuItemsList),
                    new bool[] { false }, new bool[] { false }),
                new DependencyAttribute(typeof(Online_Display_1153713834_1654082446_1_MenuItemsList_GlobalDep), new []{ "Parameters.MDI_ModuleAvailable_4" }),
                new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "d9a5c0bd-6160-2736-3041-3e6942536bb7", "Display", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_MessageNumbers_1157377631_324958438_1_Attrs()
        {
            // There are seven entries because NotPrintableAttribute is added after the constraint.
            // This is also the only factory passing user level 4 rather than 1 to
            // UserLevelValidityAttribute, so its validity check uses a different level against the
            // same shared member.
            return new DataObjectDecoratorAttributeBase[7]
            {
                new EDDMenuConstraintAttribute(),
                new NotPrintableAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_MessageNumbers_1157377631_324958438_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "MessageNumbers", "94e7cbf7-0616-c3ca-9496-adb0987ca4d9", "Message numbers", "no description available"),
                new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_ProcessValuesExpertPage_1183723861_1404910661_1_Attrs()
        {
            // This Report-style counterpart to the ProcessValues LightMenu reuses the
            // ProcessVariables key. Its identifier string differs, and a copy-and-edit of either
            // factory should keep the two strings distinct, as they are now.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_ProcessValuesExpertPage_1183723861_1404910661_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "2919252c-284f-ce0e-0521-1a4d91b6e00a", "Process variables", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_HARTInput_1187103560_1342548974_1_Attrs()
        {
            // The HARTInputX key is shared with HARTInputSelection, each with its own identifier
            // string. Both use LightMenu style and level 1 and differ in the item-list type they
            // name.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_HARTInput_1187103560_1342548974_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "d5dbb9cf-d0d9-9591-3049-192016264d7f", "HART input", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_Output1Page_1192274389_359665482_1_Attrs()
        {
            // This Report-style page uses the OutputX_1 key. Adding another output page would mean
            // a new factory with its own nested item-list type, keeping the size 6 in step with
            // the entries.
            return new DataObjectDecoratorAttributeBase[6]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Report),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new ConstantEDDMenuValueListAttribute(typeof(Online_Output1Page_1192274389_359665482_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "OutputX_1", "d3e8e80b-01bb-836e-324e-493f36256a4e", "Output 1", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }

        // By Local_UserLevel
        private static DataObjectDecoratorAttributeBase[] Online_DisplaySetup_1202910706_1645818079_1_Attrs()
        {
            // This is the second dynamic menu. Its two bool arrays each hold two false values
            // rather than one, and the DependencyAttribute names this menu's own _GlobalDep type
            // with the same "Parameters.MDI_ModuleAvailable_4" path as Display. It also reuses the
            // DisplayX key under a different identifier string.
            return new DataObjectDecoratorAttributeBase[7]
            {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.LightMenu),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.FullAccess),
                new DynamicEDDMenuValueListAttribute(
                    typeof(Online_DisplaySetup_1202910706_1645818079_1_MenuItemsList),
                    new bool[] { false, false }, new bool[] { false, false }),
                new DependencyAttribute(typeof(Online_DisplaySetup_1202910706_1645818079_1_MenuItemsList_GlobalDep), new []{ "Parameters.MDI_ModuleAvailable_4" }),
                new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "c0bcee19-0efb-81b3-8842-403b361a2f80", "Display", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            };
        }
        #endregion
    }
}
