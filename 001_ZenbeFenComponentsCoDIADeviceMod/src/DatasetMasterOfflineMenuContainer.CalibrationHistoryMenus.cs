/*
 * Builds the attribute arrays that describe offline menus and pages of the device model. Each
 * array holds an EDD menu constraint marker, a Menu or Page style, Execute access, the nested type
 * listing the entry's items, a resource-backed label, and a user-level validity tied to
 * _String_Parameters_LocalUserLevel. Every method is private and static, takes no arguments and
 * creates new attribute objects on each call, so two calls never share an array or attribute
 * instance. The methods differ in the style, the item-list type, the label arguments and the
 * user-level number, and one adds a NotPrintableAttribute.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;

using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.DataObjects.BasicDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.DataObjects.HART;
using CoDIA.Extension.Frameworks.ParameterStatesContainer.ProtocolSpecific.HART;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {
        /// <summary>
        /// Describes the "System units" entry as a Menu rather than a Page, readable from user
        /// level 1 upward in the sense carried by UserLevelValidityAttribute. Its item list comes
        /// from the nested Offline_SystemUnits_..._1_MenuItemsList type, so the entry's contents
        /// are changed there, not here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SystemUnits_605470556_1645818079_1_Attrs()
        {
            // The array length must equal the number of assignments below. An extra attribute
            // without a larger length throws IndexOutOfRangeException at run time, and a length
            // larger than the assignments leaves a null slot at the end of the returned array.
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            // Every method in this file puts the menu constraint attribute in slot 0, ahead of
            // style, access, item list, label and user level, so the arrays share one layout apart
            // from the printable flag.
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            // Menu versus Page is the one style choice these methods make. This entry and the
            // DiagnosticConfig, CurrentOutXExpert, SensorAdjustmentExpert, HARTOutput, Diagnostics
            // and Application entries use Menu, and the rest use Page.
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            // typeof binds the entry to its item-list type at compile time, so renaming or
            // removing that nested type breaks the build here instead of failing silently.
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_SystemUnits_605470556_1645818079_1_MenuItemsList)));
            // ConstantLabelAttribute takes, in order, the resource set name, the resource key, an
            // identifier string, the English text and a description. Many entries pass "no
            // description available" as the description.
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "addde2f3-0f15-b19e-90d3-979fb13b2361", "System units", "no description available"));
            // The first argument is the user-level number for this entry. In this file it is 1 for
            // most entries, 3 for Properties and Logbook, and 4 for Message formulas, and each is
            // paired with the same _String_Parameters_LocalUserLevel member.
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// "Properties" page with the same six-slot layout as System units, differing in its Page
        /// style, its own item-list type and user level 3 instead of 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SensPropertiesPage_609670868_1635201968_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_SensPropertiesPage_609670868_1635201968_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "Properties", "163337a6-cada-8c9d-d7d1-ccc9cec295bf", "Properties", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// The label key is DiagnosticEventCategory while the method and item-list names say
        /// DiagnosticConfig. The label arguments, not the method name, decide what text the entry
        /// shows.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DiagnosticConfig_672244097_1342548974_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagnosticConfig_672244097_1342548974_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "DiagnosticEventCategory", "0f164419-3019-fe14-4961-2f2110118ece", "Diagnostic event category", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Pulse/frequency/switch output page. It is the only entry here whose description states
        /// what the page holds: the PFS parameters that do not depend on the PFS mode.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CommonPFSPageExpert_681381843_1292735780_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_CommonPFSPageExpert_681381843_1292735780_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput", "8e888085-1032-ee17-cd80-2332454d0021", "Pulse/frequency/switch output", "Page containing the parameters of PFS independent of the PFS mode"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// The only method in this file that also marks its entry NotPrintableAttribute, which
        /// makes its array one slot longer and moves every later attribute up by one index.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_MessageFormulas_691475899_324958438_1_Attrs()
        {
            // Seven slots instead of six because of the NotPrintableAttribute at index 1. Removing
            // that attribute means shrinking this to 6 and renumbering the following indices back
            // down.
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            // Placed right after the constraint marker, so style, access, item list, label and
            // user level sit at indices 2 to 6 instead of 1 to 5.
            attrs[1] = (new NotPrintableAttribute());
            attrs[2] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[3] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[4] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_MessageFormulas_691475899_324958438_1_MenuItemsList)));
            attrs[5] = (new ConstantLabelAttribute("DeviceModelResources", "MessageFormulas", "1c2ffb2c-f8e7-c7df-d906-bf8571a69dc8", "Message formulas", "no description available"));
            // User level 4 is the highest number used in this file. Every other entry uses 1 or 3.
            attrs[6] = (new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// The method and item list say ManagementPage, but the label key and text are
        /// "Administration", and the description is a page reference string rather than "no
        /// description available".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ManagementPage_693853669_1978406533_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_ManagementPage_693853669_1978406533_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "Administration", "0c3b28b2-fabe-b2d4-d3fe-9399a0a875d0", "Administration", "Tooling Page #52"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// First of three Totalizer pages built identically. They differ only in the numeric suffix
        /// of the item-list type, the label key and text (TotalizerX_1 to _3, "Totalizer 1" to
        /// "Totalizer 3") and the identifier string, which varies in one character. A change to one
        /// of them normally has to be repeated in the other two.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterPage_697036366_902103066_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterPage_697036366_902103066_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "106d6048-5e55-f117-0804-cc99a7aea4f7", "Totalizer 1", "Page for Totalizer setup menu"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Second Totalizer page. It matches the first except for the _2 item-list type, the
        /// TotalizerX_2 key, its identifier string and its label text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterPage_697036366_902103066_2_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterPage_697036366_902103066_2_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "106d6048-5e55-f117-0804-cd99a7aea4f7", "Totalizer 2", "Page for Totalizer setup menu"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Third Totalizer page. It repeats the same pattern with the _3 item-list type, the
        /// TotalizerX_3 key and its own identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterPage_697036366_902103066_3_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterPage_697036366_902103066_3_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "106d6048-5e55-f117-0804-ce99a7aea4f7", "Totalizer 3", "Page for Totalizer setup menu"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// The method name says CalibrationHistoryPage, but the label key and text are "Logbook".
        /// Like Properties, it uses user level 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CalibrationHistoryPage_702886861_690891200_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_CalibrationHistoryPage_702886861_690891200_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "Logbook", "4e5937b3-c6d3-6e9a-aad5-98b4babbb0f0", "Logbook", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// "Current output 1" menu. The label key CurrentOutputXY_1 carries the output number,
        /// while the method and item-list type carry it only in the trailing _1 suffix.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutXExpert_712628691_1527585532_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutXExpert_712628691_1527585532_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1", "22471931-4511-bd37-e90c-ddc9cda19aab", "Current output 1", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Menu-style Sensor adjustment entry. It shares the label key "SensorAdjustment" and text
        /// with the Page-style entry below, but the two pass different identifier strings and
        /// different item-list types.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustmentExpert_732696324_1828870972_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustmentExpert_732696324_1828870972_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "613929f4-3343-0f18-0f46-0ad845c1bc15", "Sensor adjustment", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Page-style Sensor adjustment entry. The same resource key as the Expert menu above means
        /// both show the same label text unless the key is changed in one of them.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustmentPage_753900842_176192172_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustmentPage_753900842_176192172_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "eb062622-4947-000a-0b73-c0a8c8d8c606", "Sensor adjustment", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Page-style Diagnostics entry using label key DiagnosticsX. The Offline_Diagnostics menu
        /// further down uses the same key and text with a different identifier string, so the two
        /// are told apart by style and item list, not by label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DiagnosticsExpertPage_775692139_2062307054_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagnosticsExpertPage_775692139_2062307054_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "443e3925-2637-d508-a5cb-9fb791bbae00", "Diagnostics", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// The method and item list are named CDIEthernetConfig, while the label key and text are
        /// "Web server". The label shown comes from the ConstantLabelAttribute arguments.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CDIEthernetConfig_816274758_399072945_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_CDIEthernetConfig_816274758_399072945_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "WebServer", "9fc5c5b8-c0d6-8fc6-d8f9-b5afa98262e4", "Web server", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// "HART output" menu built with the common six-slot layout at user level 1. Its items come
        /// from Offline_HARTOutput_..._1_MenuItemsList.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTOutput_856299787_1342548974_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTOutput_856299787_1342548974_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "HARTOutputX", "dbe5d2d8-efdb-93a7-a9d8-a2740d1b0a48", "HART output", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// Menu-style Diagnostics entry. It reuses the DiagnosticsX key of the
        /// DiagnosticsExpertPage entry but has its own identifier string, Menu style and item-list
        /// type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Diagnostics_862378087_0_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_Diagnostics_862378087_0_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "ea06f8ed-e2a0-4c30-6475-6245645f55a6", "Diagnostics", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
        /// <summary>
        /// "Application" menu using the common six-slot layout at user level 1, with its items
        /// listed by Offline_Application_..._1_MenuItemsList.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Application_882533553_2144664700_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
            attrs[0] = (new global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute());
            attrs[1] = (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu));
            attrs[2] = (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Execute));
            attrs[3] = (new ConstantEDDMenuValueListAttribute(typeof(Offline_Application_882533553_2144664700_1_MenuItemsList)));
            attrs[4] = (new ConstantLabelAttribute("DeviceModelResources", "Application", "9ae9d6ea-0708-b595-97d9-9686a834225e", "Application", "no description available"));
            attrs[5] = (new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel));
            return attrs;
        }
    }
}
