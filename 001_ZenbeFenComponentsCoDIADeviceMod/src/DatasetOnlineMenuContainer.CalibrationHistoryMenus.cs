/*
 * Builds, for one part of the HART online session class, the decorator attribute arrays that
 * describe a set of online menus. Each static method allocates a new array on every call and fills
 * it in a fixed order: menu constraint, menu style, view-only access, the nested MenuItemsList
 * type naming the menu's entries, a resource-backed label, and a user-level rule paired with the
 * shared _String_Parameters_LocalUserLevel. The methods read no mutable state, so they can run in
 * any order and any number of times. Only the message formulas method differs in layout, adding a
 * not-printable marker and a seventh slot.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
    {
        #region Static Attributes
        /// <summary>
        /// Returns the attributes for the pulse/frequency/switch output page, a generic menu whose
        /// label description says it holds the settings that apply whatever the output mode is. It
        /// follows the six-slot layout that most methods below repeat; only the style, list type,
        /// label and level number vary.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CommonPFSPageExpert_681381843_1292735780_1_Attrs()
        {
            // The array length must equal the number of assignments below. Adding an attribute
            // without growing the array throws IndexOutOfRangeException, and growing it without
            // filling the new slot returns a null entry.
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            // Binding through typeof means renaming or removing the nested MenuItemsList type
            // breaks the build here rather than failing at run time.
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CommonPFSPageExpert_681381843_1292735780_1_MenuItemsList));
            // Every label in this file passes the same first string, "DeviceModelResources". The
            // second string is a key, the third an identifier string unique to this menu, and the
            // last two are the English label text and description.
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput", "6d87f935-2f47-b753-265b-50540fd91e2d", "Pulse/frequency/switch output", "Page containing the parameters of PFS independent of the PFS mode");
            // The level number is the only argument that changes between methods; each one pairs
            // it with the same static _String_Parameters_LocalUserLevel field. This page uses 1,
            // like most menus here.
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for a logbook menu styled as a status group rather than a generic
        /// menu. A second logbook method further down reuses the same key and text with a different
        /// identifier and style, so the two must stay distinct entries.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CalibrationHistory_690891200_588563044_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.STATUS_GROUP_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CalibrationHistory_690891200_588563044_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "Logbook", "b8afb0d2-a9f8-aee7-d2e0-e8d197184164", "Logbook", "no description available");
            // Uses level 3, the same value as the logbook page and the sensor module page; the
            // other menus use 1, 2 or 4.
            res[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the message formulas menu, the only method here with seven
        /// slots.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MessageFormulas_691475899_324958438_1_Attrs()
        {
            // Seven slots instead of six, because the not-printable marker is added to the usual
            // set.
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[7];
            res[0] = new EDDMenuConstraintAttribute();
            // Inserting the marker at index 1 moves the style, access, list, label and level
            // attributes one slot later than in the six-slot methods. Their order relative to each
            // other stays the same.
            res[1] = new NotPrintableAttribute();
            res[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_MessageFormulas_691475899_324958438_1_MenuItemsList));
            res[5] = new ConstantLabelAttribute("DeviceModelResources", "MessageFormulas", "e82ee2ea-0810-c3d8-c2ae-7cadac81abd3", "Message formulas", "no description available");
            // Level 4 is the highest number used in this file.
            res[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the administration page, a generic menu at level 1. Its label
        /// description is a tooling page reference rather than descriptive prose.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ManagementPage_693853669_1978406533_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ManagementPage_693853669_1978406533_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "Administration", "15b4e4c1-f205-bdd1-96c2-abaf84899bdf", "Administration", "Tooling Page #52");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for a diagnostic list menu styled as a status group. The method
        /// at the end of the file builds a generic-menu counterpart with the same key and text but
        /// its own identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_DiagnosticListExpert_694848148_2062307054_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.STATUS_GROUP_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DiagnosticListExpert_694848148_2062307054_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsList", "2d180b20-1a3d-0cf1-d3c1-d6cbd0b9a7e4", "Diagnostic list", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// The three totalizer methods are identical apart from the trailing index in their name,
        /// the list type they reference, the label key (TotalizerX_1 to TotalizerX_3), the
        /// identifier string and the label text. Adding a fourth totalizer needs a new method, its
        /// own MenuItemsList type and a unique identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterPage_697036366_902103066_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterPage_697036366_902103066_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "4d4a4858-3247-f1d6-cfc2-b2b5b3b09f12", "Totalizer 1", "Page for Totalizer setup menu");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Second totalizer page; only the index-specific values differ from the first.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterPage_697036366_902103066_2_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterPage_697036366_902103066_2_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "4d4a4858-3247-f1d6-d0c2-b2b5b3b09f12", "Totalizer 2", "Page for Totalizer setup menu");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Third totalizer page, built the same way as the first two.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterPage_697036366_902103066_3_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterPage_697036366_902103066_3_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "4d4a4858-3247-f1d6-d1c2-b2b5b3b09f12", "Totalizer 3", "Page for Totalizer setup menu");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the logbook page. It uses a generic style, while the earlier
        /// logbook method uses a status group. It shares that method's key, text and level 3 but
        /// has its own identifier string and list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CalibrationHistoryPage_702886861_690891200_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CalibrationHistoryPage_702886861_690891200_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "Logbook", "24b5b0d6-aeca-94a8-9bdd-c5c2bfa9ddfd", "Logbook", "no description available");
            res[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the first current output menu, styled as a status group at
        /// level 1. The label key carries an index suffix, as the totalizer keys do.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CurrentOutXExpert_712628691_1527585532_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.STATUS_GROUP_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutXExpert_712628691_1527585532_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1", "06332f14-fd67-d3de-e0f2-d8a8a964b1eb", "Current output 1", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for a sensor adjustment menu styled as a status group. The sensor
        /// adjustment page method below uses the same key and text with a generic style and a
        /// different identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustmentExpert_732696324_1828870972_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.STATUS_GROUP_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustmentExpert_732696324_1828870972_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "16f61d46-4f48-f819-0d02-50c8cbcdf0dd", "Sensor adjustment", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the monitoring results menu, a generic menu at level 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatMonitoringResult_749297584_668291252_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatMonitoringResult_749297584_668291252_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "MonitoringStatus", "45702d48-3b40-fc00-140e-1c0725a4db17", "Monitoring results", "no description available");
            // Level 2 is used only here and by the verification results menu.
            res[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Generic-menu counterpart of the sensor adjustment status group above, with its own list
        /// type and identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustmentPage_753900842_176192172_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustmentPage_753900842_176192172_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "1324334a-403a-f446-c3d1-d3dfd5be7baa", "Sensor adjustment", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the diagnostics page, a generic menu at level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_DiagnosticsExpertPage_775692139_2062307054_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DiagnosticsExpertPage_775692139_2062307054_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "2627103a-1638-8f9e-a2e0-9cc2bdb8d3e2", "Diagnostics", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the sensor module page at level 3. Like the administration
        /// page, its description is a tooling page reference.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_SensorInfoPage_801480322_198074752_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensorInfoPage_801480322_198074752_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorModule", "aed8d3e5-fc0b-c3d5-7ac4-a0aaa486404c", "Sensor module", "Tooling Page #49.1");
            res[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the web server configuration menu, a generic menu at level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CDIEthernetConfig_816274758_399072945_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CDIEthernetConfig_816274758_399072945_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "WebServer", "b2baaad9-cff6-c2cc-b8d8-b489719d2f6a", "Web server", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Returns the attributes for the verification results menu, a status group at level 2,
        /// matching the monitoring results menu.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatVerificationResult_821744891_1278170632_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.STATUS_GROUP_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatVerificationResult_821744891_1278170632_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "VerificationResults", "a5d6b973-6534-ea06-0c0d-1f00f7f8f06d", "Verification results", "no description available");
            res[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
            return res;
        }
        /// <summary>
        /// Generic-menu counterpart of the diagnostic list status group, with its own list type and
        /// identifier string. It uses level 1, the same as that status group.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_PageDiagnosticList_840982329_1748125528_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] res = new DataObjectDecoratorAttributeBase[6];
            res[0] = new EDDMenuConstraintAttribute();
            res[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.GENERIC_MENU);
            res[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_VIEW);
            res[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_PageDiagnosticList_840982329_1748125528_1_MenuItemsList));
            res[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsList", "0a270242-4746-b194-ceed-dbcb936ca8d0", "Diagnostic list", "no description available");
            res[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return res;
        }
        #endregion
    }
}
