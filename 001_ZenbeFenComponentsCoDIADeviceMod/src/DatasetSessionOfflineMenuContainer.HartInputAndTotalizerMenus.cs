/*
 * Builds the decorator attributes for the offline menus of a HART offline session. For each menu
 * it records that the menu is a constraint menu, its style (Root or Item) and its read-write
 * access. It also records the menu-items list type that supplies its entries, a label taken from
 * DeviceModelResources, and the user level at which the menu is valid. Each private static method
 * returns a new array on every call, filled slot by slot from literals, so the methods share no
 * state and need no call order. Display and DisplaySetup take their item list dynamically and add
 * a dependency on one module-availability parameter. MessageNumbers and AmpSettingsPage are marked
 * not printable and are valid at Specialist level, and all the other menus use one six-slot
 * layout.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.EDDDataTypes;
    using DataTypes = global::CoDIA.Extension.DataTypes;

    public partial class DatasetSessionOfflineMenuContainer : global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.HARTOfflineSessionBase
    {
        #region Attributes declaration
        /// <summary>
        /// Attributes for the Display menu, a Root menu. Its entries come from a dynamic value list
        /// rather than a constant one, so it needs seven slots, the extra one being the dependency
        /// at slot 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Display_1153713834_1654082446_1_Attrs()
        {
            // The array length must match the slots assigned below. With length 7 and slots 0 to 6
            // filled, no entry is left null. A length of 6 would make the attrs[6] assignment
            // throw IndexOutOfRangeException, and a length of 8 would return a trailing null.
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            // Unlike the constant list attribute, the dynamic one takes the items list type plus
            // two bool arrays, each holding one false entry here. DisplaySetup passes two entries
            // in each, so the array lengths are not the same across menus.
            attrs[3] = new DynamicEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Display_1153713834_1654082446_1_MenuItemsList), new bool[] { false }, new bool[] { false, });
            // Pairs a GlobalDep type with the parameter path "Parameters.MDI_ModuleAvailable_4".
            // DisplaySetup names the same path, so both dynamic Display menus hang on this one
            // parameter, and renaming it means editing both methods.
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Display_1153713834_1654082446_1_MenuItemsList_GlobalDep), new string[] { "Parameters.MDI_ModuleAvailable_4" });
            // The label arguments are, in order, the resource set, the resource key, an identifier
            // string, the plain-text label and a description text. DisplaySetup also uses the key
            // DisplayX, but with a different identifier string, so the two menus share a key
            // without sharing an identifier.
            attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DisplayX", "db13eca3-d6ba-2130-3d63-2d183362339a", "Display", "no description available");
            // User level About, paired with the level parameter named by
            // _String_Parameters_LocalUserLevel, as in every method here except MessageNumbers and
            // AmpSettingsPage.
            attrs[6] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the Message numbers menu, an Item menu with a constant value list. It is
        /// not printable and is tied to Specialist level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_MessageNumbers_1157377631_324958438_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
            attrs[0] = new EDDMenuConstraintAttribute();
            // Putting NotPrintableAttribute at slot 1 pushes style, access, value list, label and
            // user level one slot later than in the six-slot layout, which is why this array needs
            // seven entries.
            attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_MessageNumbers_1157377631_324958438_1_MenuItemsList));
            attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MessageNumbers", "1535a7e5-e1f4-c5e5-d9f7-916da2a989c3", "Message numbers", "no description available");
            // Specialist instead of About is the user-level difference this menu shares only with
            // AmpSettingsPage.
            attrs[6] = new UserLevelValidityAttribute(EnumUserLevels.Specialist, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the process values expert page, an Item menu. It uses the six-slot layout
        /// most methods here follow: constraint, style, access, constant value list, label and user
        /// level, in that order.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessValuesExpertPage_1183723861_1404910661_1_Attrs()
        {
            // Six slots, indexes 0 to 5, each assigned exactly once below, so the returned array
            // holds no null entries.
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            // A constant value list takes only the items list type, with none of the bool arrays
            // the dynamic list needs.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_ProcessValuesExpertPage_1183723861_1404910661_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "51653c17-3b29-e71f-e43b-02f70f4682fd", "Process variables", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the HART input menu, a Root menu with a constant item list at About
        /// level, labelled through the key HARTInputX.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInput_1187103560_1342548974_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_HARTInput_1187103560_1342548974_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "bddae8d9-cfcc-90a9-abbe-2d200e19076d", "HART input", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the Output 1 page, an Item menu labelled through the key OutputX_1, in
        /// the six-slot layout.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Output1Page_1192274389_359665482_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Output1Page_1192274389_359665482_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "OutputX_1", "daa9e6e6-fe08-c08b-999b-2f253e38276c", "Output 1", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the Display setup menu. Like the Display menu at the top, it is a Root
        /// menu with seven slots, a dynamic value list and a dependency on
        /// Parameters.MDI_ModuleAvailable_4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DisplaySetup_1202910706_1645818079_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            // There are two entries in each bool array here against one in the Display menu, and
            // every entry is false.
            attrs[3] = new DynamicEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DisplaySetup_1202910706_1645818079_1_MenuItemsList), new bool[] { false, false }, new bool[] { false, false, });
            // The dependency path is the same as in the Display menu, but the GlobalDep type is
            // this menu's own.
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_DisplaySetup_1202910706_1645818079_1_MenuItemsList_GlobalDep), new string[] { "Parameters.MDI_ModuleAvailable_4" });
            attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DisplayX", "9fdbd3ba-0516-cdcb-97e0-851935342761", "Display", "no description available");
            attrs[6] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the HART input configuration menu, a Root menu in the six-slot layout,
        /// labelled through the key Configuration.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputConfiguration_1209813798_1187103560_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_HARTInputConfiguration_1209813798_1187103560_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Configuration", "4a622f2c-1535-0100-113c-a48a9599abeb", "Configuration", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the electrode cleaning circuit expert menu, an Item menu in the six-slot
        /// layout at About level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "65a6987a-8b79-987e-88db-b1835d67633b", "Electrode cleaning circuit", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the HART input submenu labelled Input, a Root menu with a constant item
        /// list. Its label key is InputX, not the HARTInputX used by the HART input menu.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputInput_1231377116_1187103560_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_HARTInputInput_1231377116_1187103560_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "InputX", "a8ceccb5-cfe4-cbe5-ee05-82190d19043e", "Input", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the additional settings page, an Item menu in the six-slot layout.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_AdditionalPFSPageExpert_1289188113_1292735780_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_AdditionalPFSPageExpert_1289188113_1292735780_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "AdditionalSettings", "4776630d-3525-c6f6-db2d-0cf2d63a0176", "Additional settings", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the menu labelled Pulse/frequency/switch output 1, a Root menu in the
        /// six-slot layout with its own constant item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_PulseFreqStatOutExpert_1292735780_1527585532_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_PulseFreqStatOutExpert_1292735780_1527585532_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "9daf739e-82bf-6d71-293f-1aba5826416c", "Pulse/frequency/switch output 1", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the totalizer page, an Item menu labelled through the key TotalizerX. It
        /// is distinct from the two Root totalizer menus at the end, which use the keys
        /// TotalizerX_1 and TotalizerX_2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalizerPage_1307359205_1656662337_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_TotalizerPage_1307359205_1656662337_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "a3d6bde2-cbfd-c8c6-d0cb-a98eab921663", "Totalizer", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the output values menu, a Root menu in the six-slot layout, labelled
        /// through the key OutputValue.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_OutputValuesExpert_1330342154_470353988_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_OutputValuesExpert_1330342154_470353988_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "OutputValue", "18281db0-d5ca-98a4-cc17-d2d1f2d779d2", "Output values", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the Communication menu, a Root menu in the six-slot layout whose resource
        /// key and plain-text label are both Communication.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Communication_1342548974_2144664700_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_Communication_1342548974_2144664700_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Communication", "1bc2b4d1-de06-c9db-d9d1-937a98a78bdd", "Communication", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the amplifier settings page. It has the same shape as the Message numbers
        /// menu: seven slots, NotPrintableAttribute at slot 1, Item style and Specialist level.
        /// Adding or removing an attribute here means resizing the array and shifting every later
        /// index.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_AmpSettingsPage_1366316138_96644608_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Item);
            attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_AmpSettingsPage_1366316138_96644608_1_MenuItemsList));
            attrs[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Settings", "b1cdc2de-e106-b1d5-d505-bf8d3736065e", "Settings", "no description available");
            // Specialist level matches the Message numbers menu, while every other menu here uses
            // About.
            attrs[6] = new UserLevelValidityAttribute(EnumUserLevels.Specialist, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the Totalizer 1 menu, a Root menu in the six-slot layout, labelled
        /// through the key TotalizerX_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpert_1403155563_882533553_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_TotalInventoryCounterExpert_1403155563_882533553_1_MenuItemsList));
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "f4647750-6982-2525-1c19-f5fbd5ad7ad6", "Totalizer 1", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        /// <summary>
        /// Attributes for the Totalizer 2 menu. It mirrors Totalizer 1 except for its items list
        /// type, its label key TotalizerX_2, its plain-text label and the label's identifier
        /// string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpert_1403155563_882533553_2_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = new EDDMenuConstraintAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Root);
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Offline_TotalInventoryCounterExpert_1403155563_882533553_2_MenuItemsList));
            // The identifier string differs from the one in the Totalizer 1 method by a single
            // character. When copying one of these two methods to make another, check that this
            // argument is changed along with the key and the items list type.
            attrs[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "f4647750-6982-2525-1c19-f5fbd6ad7ad6", "Totalizer 2", "no description available");
            attrs[5] = new UserLevelValidityAttribute(EnumUserLevels.About, _String_Parameters_LocalUserLevel);
            return attrs;
        }
        #endregion
    }
}
