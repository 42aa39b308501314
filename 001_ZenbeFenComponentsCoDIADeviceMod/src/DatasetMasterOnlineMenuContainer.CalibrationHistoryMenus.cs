/*
 * Builds the fixed set of decorator attributes for eighteen online menus and pages of the device
 * model. Every method is static, takes no input and returns a newly allocated array, so calls
 * share no state and a caller may change the array it gets. Each array holds a menu constraint, a
 * layout style, direct access, the type that lists the menu's items, a resource-backed label, and
 * a user-level validity tied to _String_Parameters_LocalUserLevel. Apart from one extra
 * non-printable marker, the methods differ only in these argument values.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOnlineMenuContainer : HARTOnlineDeviceModelBase
    {
        /// <summary>
        /// Pulse/frequency/switch output page with row layout at user level 1. The type passed to
        /// the value-list attribute has the same name stem as this method, and every method in the
        /// file follows that pairing.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CommonPFSPageExpert_681381843_1292735780_1_Attrs()
        {
            // The label attribute takes a resource set name, a resource key, an identifier string
            // and two literal texts. Here the last text says the page's parameters do not depend
            // on the PFS mode.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_CommonPFSPageExpert_681381843_1292735780_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput", "6d87f935-2f47-b753-265b-50540fd91e2d", "Pulse/frequency/switch output", "Page containing the parameters of PFS independent of the PFS mode"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Logbook menu with horizontal layout at user level 3. Most pages in this file use level
        /// 1: twelve of the eighteen methods do.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CalibrationHistory_690891200_588563044_1_Attrs()
        {
            // Five methods use RowPageHorizontal (this one and the diagnostic list, current
            // output, sensor adjustment and verification results menus). The other thirteen use
            // RowPage.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPageHorizontal), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_CalibrationHistory_690891200_588563044_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "Logbook", "b8afb0d2-a9f8-aee7-d2e0-e8d197184164", "Logbook", "no description available"), new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Message formulas menu, the only method that adds NotPrintableAttribute. It also carries
        /// the highest user level in the file, 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MessageFormulas_691475899_324958438_1_Attrs()
        {
            // The extra marker sits second, between the constraint and the style. The other arrays
            // keep the same relative order as the rest of the file.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new NotPrintableAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_MessageFormulas_691475899_324958438_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "MessageFormulas", "e82ee2ea-0810-c3d8-c2ae-7cadac81abd3", "Message formulas", "no description available"), new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Administration page with row layout at user level 1. Its last label string is a tooling
        /// page reference rather than a description.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ManagementPage_693853669_1978406533_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_ManagementPage_693853669_1978406533_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "Administration", "15b4e4c1-f205-bdd1-96c2-abaf84899bdf", "Administration", "Tooling Page #52"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Diagnostic list with horizontal layout. The same resource key "DiagnosticsList" is used
        /// again by the row-style page at the end of the file, with a different identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_DiagnosticListExpert_694848148_2062307054_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPageHorizontal), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_DiagnosticListExpert_694848148_2062307054_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsList", "2d180b20-1a3d-0cf1-d3c1-d6cbd0b9a7e4", "Diagnostic list", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// First of three totalizer pages. The three differ only in the numeric suffix of the
        /// method and item-list type, the resource key suffix and the identifier string. Style,
        /// access, label texts apart from the number, and user level 1 are the same for all three.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterPage_697036366_902103066_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterPage_697036366_902103066_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "4d4a4858-3247-f1d6-cfc2-b2b5b3b09f12", "Totalizer 1", "Page for Totalizer setup menu"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Second totalizer page. Its identifier differs from the first only in the fourth group,
        /// d0c2 instead of cfc2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterPage_697036366_902103066_2_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterPage_697036366_902103066_2_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "4d4a4858-3247-f1d6-d0c2-b2b5b3b09f12", "Totalizer 2", "Page for Totalizer setup menu"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Third totalizer page. Its identifier's fourth group is d1c2, one step after the second
        /// page's d0c2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterPage_697036366_902103066_3_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterPage_697036366_902103066_3_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "4d4a4858-3247-f1d6-d1c2-b2b5b3b09f12", "Totalizer 3", "Page for Totalizer setup menu"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Logbook page with row layout at user level 3, the same level as the horizontal Logbook
        /// menu. Both use the resource key "Logbook" but have different identifier strings.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CalibrationHistoryPage_702886861_690891200_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_CalibrationHistoryPage_702886861_690891200_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "Logbook", "24b5b0d6-aeca-94a8-9bdd-c5c2bfa9ddfd", "Logbook", "no description available"), new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Current output 1 with horizontal layout at user level 1. Its resource key ends in _1,
        /// like the totalizer keys.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CurrentOutXExpert_712628691_1527585532_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPageHorizontal), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutXExpert_712628691_1527585532_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1", "06332f14-fd67-d3de-e0f2-d8a8a964b1eb", "Current output 1", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Sensor adjustment with horizontal layout. The key "SensorAdjustment" is also used by the
        /// row-style sensor adjustment page below, with another identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustmentExpert_732696324_1828870972_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPageHorizontal), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustmentExpert_732696324_1828870972_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "16f61d46-4f48-f819-0d02-50c8cbcdf0dd", "Sensor adjustment", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Monitoring results page with row layout at user level 2. Its resource key
        /// "MonitoringStatus" differs from its label text, so to find the resource entry, search by
        /// key rather than by the displayed words.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatMonitoringResult_749297584_668291252_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatMonitoringResult_749297584_668291252_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "MonitoringStatus", "45702d48-3b40-fc00-140e-1c0725a4db17", "Monitoring results", "no description available"), new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Row-style sensor adjustment page at user level 1. It shares its resource key with the
        /// horizontal menu above but has its own identifier and item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustmentPage_753900842_176192172_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustmentPage_753900842_176192172_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "1324334a-403a-f446-c3d1-d3dfd5be7baa", "Sensor adjustment", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Diagnostics page with row layout at user level 1, using the resource key "DiagnosticsX".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_DiagnosticsExpertPage_775692139_2062307054_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_DiagnosticsExpertPage_775692139_2062307054_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "2627103a-1638-8f9e-a2e0-9cc2bdb8d3e2", "Diagnostics", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Sensor module page at user level 3. Like the administration page, its last label string
        /// is a tooling page reference.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_SensorInfoPage_801480322_198074752_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_SensorInfoPage_801480322_198074752_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "SensorModule", "aed8d3e5-fc0b-c3d5-7ac4-a0aaa486404c", "Sensor module", "Tooling Page #49.1"), new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Web server page using the resource key "WebServer", with row layout and user level 1
        /// like most pages here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_CDIEthernetConfig_816274758_399072945_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_CDIEthernetConfig_816274758_399072945_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "WebServer", "b2baaad9-cff6-c2cc-b8d8-b489719d2f6a", "Web server", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Verification results with horizontal layout at user level 2, the same level as the
        /// monitoring results page.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatVerificationResult_821744891_1278170632_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPageHorizontal), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatVerificationResult_821744891_1278170632_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "VerificationResults", "a5d6b973-6534-ea06-0c0d-1f00f7f8f06d", "Verification results", "no description available"), new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel) };
        }

        /// <summary>
        /// Diagnostic list page with row layout and user level 1. It is the row-style counterpart
        /// of the horizontal diagnostic list menu, and both use the key "DiagnosticsList".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_PageDiagnosticList_840982329_1748125528_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RowPage), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.DirectAccess), new ConstantEDDMenuValueListAttribute(typeof(Online_PageDiagnosticList_840982329_1748125528_1_MenuItemsList)), new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsList", "0a270242-4746-b194-ceed-dbcb936ca8d0", "Diagnostic list", "no description available"), new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel) };
        }
    }
}
