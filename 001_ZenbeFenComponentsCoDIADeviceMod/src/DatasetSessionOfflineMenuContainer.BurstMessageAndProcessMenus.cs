/*
 * Builds the decorator attribute sets that describe the menus of an offline HART session, as
 * static factories in one part of a partial class based on HARTOfflineSessionBase. Each factory
 * returns a new array that marks a menu with EDDMenuConstraintAttribute and gives it a display
 * style, Read access, the type of its nested items list and a resource-backed label. All of them
 * except the three RECORD factories also add a UserLevelValidityAttribute. The factories keep no
 * state and need no call order; the only value they read from outside their own body is the static
 * member _String_Parameters_LocalUserLevel.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.EDDDataTypes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;

    public partial class DatasetSessionOfflineMenuContainer : global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.HARTOfflineSessionBase {
        
        #region MenuItems
        /// <summary>
        /// Describes the first totalizer menu as a DOTDISPLAY entry. Its contents come from the
        /// nested type Offline_TotalInventoryCounter_902103066_1645818079_1_MenuItemsList, which is
        /// passed as a Type and not as an instance. Because the method builds a new array on every
        /// call, a caller that changes the returned array cannot affect what later calls return.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounter_902103066_1645818079_1_Attrs() {
            // The attribute order is the same in every factory in this file: constraint marker,
            // style, access, items list, label, then user level. Keep that order when adding an
            // entry, so the sets can still be compared line by line.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounter_902103066_1645818079_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "1c324810-3d32-ecdb-aeab-a1c8c5e7b905", "Totalizer 1", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Same as the first totalizer set except for the items list type, the label key
        /// "TotalizerX_2", the identifier string and the text "Totalizer 2". The numeric suffix _2
        /// in the method name matches the suffix of the items list type it references.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounter_902103066_1645818079_2_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounter_902103066_1645818079_2_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "1c324810-3d32-ecdc-aeab-a1c8c5e7b905", "Totalizer 2", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Third totalizer menu. It differs from the other two only in its _3 items list type and
        /// its own label key, identifier string and text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounter_902103066_1645818079_3_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounter_902103066_1645818079_3_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "1c324810-3d32-ecdd-aeab-a1c8c5e7b905", "Totalizer 3", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Describes a burst configuration screen with the PAGE style instead of DOTDISPLAY. The
        /// label arguments match those of the _2 and _3 page factories exactly, so these three sets
        /// are told apart only by the items list type each one references.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigXPage_937555571_1762106666_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfigXPage_937555571_1762106666_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "f042391e-0534-070f-0643-1ae91a1bdcda", "Burst configuration 1", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Describes a burst message menu with the RECORD style. Unlike the PAGE and DOTDISPLAY
        /// sets, it has no UserLevelValidityAttribute, so this array holds five attributes rather
        /// than six.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Record_BurstMessage_422542104_937555571_1_Attrs() {
            // In this label the fourth argument, "Burst message @1", is the display text, and
            // "Record" takes the description position that most other labels fill with "no
            // description available".
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RECORD),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_Record_BurstMessage_422542104_937555571_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record")
            };
        }
        
        /// <summary>
        /// Second burst configuration page. The label key and identifier string are the same as in
        /// the _1 page. Only the type
        /// Offline_HARTBurstConfigXPage_937555571_1762106666_2_MenuItemsList differs.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigXPage_937555571_1762106666_2_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfigXPage_937555571_1762106666_2_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "f042391e-0534-070f-0643-1ae91a1bdcda", "Burst configuration 1", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Second RECORD set. Like the other two record factories, it leaves out the user level
        /// attribute and repeats the same label arguments, paired with its own _2 items list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Record_BurstMessage_422542104_937555571_2_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RECORD),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_Record_BurstMessage_422542104_937555571_2_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record")
            };
        }
        
        /// <summary>
        /// Third burst configuration page, built the same way as the first two apart from its _3
        /// items list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigXPage_937555571_1762106666_3_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfigXPage_937555571_1762106666_3_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "f042391e-0534-070f-0643-1ae91a1bdcda", "Burst configuration 1", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Third RECORD set. If a user level attribute is ever added here, it would need to go into
        /// all three record factories so that the record menus stay alike.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Record_BurstMessage_422542104_937555571_3_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RECORD),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_Record_BurstMessage_422542104_937555571_3_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstMessageX", "4c7a8369-a298-377b-6299-855769707c78", "Burst message @1", "Record")
            };
        }
        
        /// <summary>
        /// Low flow cut off shown as a DOTDISPLAY entry. The factory for
        /// Offline_LowFlowCutOffSelection further down uses the same label key "LowFlowCutoff" with
        /// a different identifier string and the PAGE style.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_LowFlowCutoff_956782817_1142674156_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_LowFlowCutoff_956782817_1142674156_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "0ed59ae5-e70c-caac-d0d1-a163aab16bcb", "Low flow cut off", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Process variable adjustment as a DOTDISPLAY entry. The label key
        /// "ProcessVariableAdjustment" also appears in the ProcessAdjustmentPage factory, but the
        /// identifier string there is different.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessVariablesAdjustment_995442909_732696324_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessVariablesAdjustment_995442909_732696324_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ProcessVariableAdjustment", "a3e6c1b7-e7d6-5e5a-793f-0fc80008f03e", "Process variable adjustment", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// HART input selection as a DOTDISPLAY entry, labelled through the key "HARTInputX". Its
        /// name shares the number 1121424190 with the SetupPage factory; nothing in this file reads
        /// these numbers, so they only tie each factory to its items list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputSelection_1004902476_1121424190_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInputSelection_1004902476_1121424190_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "1d3f23b7-aec3-9295-c7ed-a3a9978a72af", "HART input", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// PAGE-style counterpart of the process variable adjustment entry. It has the same
        /// resource key and text "Process variable adjustment" but its own identifier string, which
        /// keeps the two labels apart.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessAdjustmentPage_1005184094_995442909_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessAdjustmentPage_1005184094_995442909_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ProcessVariableAdjustment", "baae6080-3840-f310-0f35-081933452069", "Process variable adjustment", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// System units as a DOTDISPLAY entry. As in every other non-record set, read access is set
        /// through the fully qualified EnumMenuMethodAccess.Read, and user level validity is built
        /// from the constant 1 and _String_Parameters_LocalUserLevel.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SystemUnitsExpert_1012299316_1828870972_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_SystemUnitsExpert_1012299316_1828870972_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "162b3aaa-d4d7-64d7-c810-dedbd1a180ca", "System units", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// External compensation shown as a PAGE. Its items list is the nested type with the same
        /// name prefix and the suffix _MenuItemsList. That naming pattern holds for every factory
        /// in this file, so renaming a factory means renaming its list type as well.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ExternalCompensationPage_1016403727_2037851406_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ExternalCompensationPage_1016403727_2037851406_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ExternalCompensation", "b8d5c626-372c-fcdf-1b47-fbf2141d1341", "External compensation", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Setup screen with the PAGE style, labelled "Setup" through the key "SetupX".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SetupPage_1072054479_1121424190_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_SetupPage_1072054479_1121424190_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "SetupX", "aaeffceb-f6b6-1e32-3665-2b272a3d2494", "Setup", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// PAGE-style low flow cut off selection. It shares the label key and text "Low flow cut
        /// off" with the DOTDISPLAY factory above and differs from it by identifier string, style
        /// and items list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_LowFlowCutOffSelection_1121630497_1652693260_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.PAGE),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_LowFlowCutOffSelection_1121630497_1652693260_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "LowFlowCutoff", "2b6c0534-1424-fd0f-f12f-9b81c5c79d18", "Low flow cut off", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        
        /// <summary>
        /// Process variables as a DOTDISPLAY entry, labelled through the key "ProcessVariables".
        /// Like the other factories, it returns a fresh array with six attributes in the standard
        /// order.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessValues_1135896965_1854475706_1_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.DOTDISPLAY),
                new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Read),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessValues_1135896965_1854475706_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "14391345-e315-c1d6-c9d5-a47b9ba582c0", "Process variables", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        #endregion
    }
}
