/*
 * Builds, through parameterless static factory methods, the decorator attribute arrays that
 * describe the menus and images of this partial offline session container. Each method returns a
 * new array on every call, and every array starts with a constraint attribute followed by the
 * attributes that set up the entry. The four Offline_ menus share one shape: submenu style,
 * offline access, a fixed item list, a resource-backed label and a user-level validity check. The
 * download menus get their item lists from dynamic list types tied to dependency types, and the
 * per-instance menus use submenu style, standard access and a fixed item list.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.EDDDataTypes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;


    /// <summary>
    /// A dataset session offline menu container.
    /// </summary>
    public partial class DatasetSessionOfflineMenuContainer : HARTOfflineSessionBase {

        #region Attributes

        /// <summary>
        /// Attributes for the Diagnostics submenu. EDDMenuConstraintAttribute comes first here,
        /// where the non-Offline entries use NoConstraintsAttribute. Its items come from a fixed
        /// list type, so they do not change at run time. The label is looked up in
        /// DeviceModelResources by key, with "Diagnostics" as the shown text. The trailing
        /// UserLevelValidityAttribute takes 1 and _String_Parameters_LocalUserLevel, the same pair
        /// used by the other three Offline_ menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DiagnosticsExpert_2062307054_2144664700_1_Attrs() {
            return
            [
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.OFFLINE),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagnosticsExpert_2062307054_2144664700_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "14363f07-c1d0-62d7-b900-ccbfca928adb", "Diagnostics", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            ];
        }

        /// <summary>
        /// Same shape as the Diagnostics menu, but it points at the electrode cleaning circuit item
        /// list and label key. If the item list type is renamed, the typeof argument must change
        /// with it, because the list type is the only link between this menu and its items.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_Attrs() {
            return
            [
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.OFFLINE),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "68a5937b-877e-987e-88db-b1835c686134", "Electrode cleaning circuit", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            ];
        }

        /// <summary>
        /// Offline submenu for burst configuration, built with the same attributes as the other
        /// Offline_ menus. Only the item list type and the label key, identifier and text differ.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfig_2118029393_856299787_1_Attrs() {
            return
            [
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.OFFLINE),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfig_2118029393_856299787_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration", "2b452e31-334e-3fd8-e10d-9b8f787e6ea7", "Burst configuration", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            ];
        }

        /// <summary>
        /// Offline submenu labelled "Expert", built the same way as the other Offline_ menus.
        /// Keeping the label key, identifier and shown text together in one ConstantLabelAttribute
        /// call means a label change is made here alone.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Expert_2144664700_0_1_Attrs() {
            return
            [
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.OFFLINE),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_Expert_2144664700_0_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Expert", "7b885170-6ca5-5d65-77a5-f8e40c00e337", "Expert", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
            ];
        }

        /// <summary>
        /// Image entries carry no menu style, access or item list. They only pair
        /// NoConstraintsAttribute with a file name looked up in the ImageResources resource set.
        /// The file name must match an entry in that set exactly.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_Image_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDImagePathAttribute("ImageResources", "Promag100.gif"),
            ];
        }

        /// <summary>
        /// Same image pattern as the root image, pointing at a different file in ImageResources.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] AreaMenuImageRight_425078829_2113184250_1_Image_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDImagePathAttribute("ImageResources", "ehlogo.gif"),
            ];
        }

        /// <summary>
        /// Same image pattern again. The Left and Right parts of the method names are the only
        /// thing that tells these two area images apart, since their attribute shapes are
        /// identical.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] AreaMenuImageLeft_1348997780_2113184250_1_Image_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDImagePathAttribute("ImageResources", "promag100_small.gif"),
            ];
        }

        /// <summary>
        /// Root of the download menus. Its items come from DynamicEDDMenuValueListAttribute, built
        /// with Download_Root_MenuItemsList and two true flags, rather than from a fixed list. The
        /// DependencyAttribute links Download_Root_MenuItemsList_GlobalDep to the path
        /// "Parameters.UpDownloadDatasetParameter", written without the "$." prefix used by the
        /// Restore and Clone menus. The access is STANDARD, not OFFLINE.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Download_Root_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new DynamicEDDMenuValueListAttribute(typeof(Download_Root_MenuItemsList), [true, true]),
                new DependencyAttribute(typeof(Download_Root_MenuItemsList_GlobalDep), ["Parameters.UpDownloadDatasetParameter"]),
            ];
        }

        /// <summary>
        /// Restore submenu with a dynamic item list. Its DependencyAttribute links
        /// Download_Dataset_Restore_DynamicInstanceDep to the two active-instance parameters and
        /// the PFS_ parameters with suffix 1. Each path starts with "$.". The list must stay in
        /// step with the parameters that the item list reads, so adding a PFS_ parameter to the
        /// menu also means adding its path here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Download_Dataset_Restore_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new DynamicEDDMenuValueListAttribute(typeof(Download_Dataset_Restore_MenuItemsList)),
                new DependencyAttribute(typeof(Download_Dataset_Restore_DynamicInstanceDep), ["$.Parameters.ModuleInfo_ActInstance", "$.Parameters.PulseFrequencyState_ActInstance", "$.Parameters.PFS_FrequencyDamping_1", "$.Parameters.PFS_FrequencyFailsafeMode_1", "$.Parameters.PFS_FrequencyFailsafeValue_1", "$.Parameters.PFS_FrequencyInputSelector_1", "$.Parameters.PFS_FrequencyMaxFrequency_1", "$.Parameters.PFS_FrequencyMaxValue_1", "$.Parameters.PFS_FrequencyMeasuringMode_1", "$.Parameters.PFS_FrequencyMinFrequency_1", "$.Parameters.PFS_FrequencyMinValue_1", "$.Parameters.PFS_OperatingMode_1", "$.Parameters.PFS_OutSignalInvert_1", "$.Parameters.PFS_PulseFailsafeMode_1", "$.Parameters.PFS_PulseInputSelector_1", "$.Parameters.PFS_PulseMeasuringMode_1", "$.Parameters.PFS_PulseValue_1", "$.Parameters.PFS_PulseWidth_1", "$.Parameters.PFS_StateSwitchOffDelay_1", "$.Parameters.PFS_StateSwitchOffValue_1", "$.Parameters.PFS_StateSwitchOnDelay_1", "$.Parameters.PFS_StateSwitchOnValue_1", "$.Parameters.PFS_StateMode_1", "$.Parameters.PFS_MessageSelector_1", "$.Parameters.PFS_LimitCheckSelector_1", "$.Parameters.PFS_DirectionCheckSelector_1", "$.Parameters.PFS_StateValueSelector_1", "$.Parameters.PFS_StateFailsafeMode_1"]),
            ];
        }

        /// <summary>
        /// Clone submenu built like the Restore menu, with its own list and dependency types but
        /// the same dependency paths. A change to one path list should be made in both methods, or
        /// the two menus will react to different parameters.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Download_Dataset_Clone_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new DynamicEDDMenuValueListAttribute(typeof(Download_Dataset_Clone_MenuItemsList)),
                new DependencyAttribute(typeof(Download_Dataset_Clone_DynamicInstanceDep), ["$.Parameters.ModuleInfo_ActInstance", "$.Parameters.PulseFrequencyState_ActInstance", "$.Parameters.PFS_FrequencyDamping_1", "$.Parameters.PFS_FrequencyFailsafeMode_1", "$.Parameters.PFS_FrequencyFailsafeValue_1", "$.Parameters.PFS_FrequencyInputSelector_1", "$.Parameters.PFS_FrequencyMaxFrequency_1", "$.Parameters.PFS_FrequencyMaxValue_1", "$.Parameters.PFS_FrequencyMeasuringMode_1", "$.Parameters.PFS_FrequencyMinFrequency_1", "$.Parameters.PFS_FrequencyMinValue_1", "$.Parameters.PFS_OperatingMode_1", "$.Parameters.PFS_OutSignalInvert_1", "$.Parameters.PFS_PulseFailsafeMode_1", "$.Parameters.PFS_PulseInputSelector_1", "$.Parameters.PFS_PulseMeasuringMode_1", "$.Parameters.PFS_PulseValue_1", "$.Parameters.PFS_PulseWidth_1", "$.Parameters.PFS_StateSwitchOffDelay_1", "$.Parameters.PFS_StateSwitchOffValue_1", "$.Parameters.PFS_StateSwitchOnDelay_1", "$.Parameters.PFS_StateSwitchOnValue_1", "$.Parameters.PFS_StateMode_1", "$.Parameters.PFS_MessageSelector_1", "$.Parameters.PFS_LimitCheckSelector_1", "$.Parameters.PFS_DirectionCheckSelector_1", "$.Parameters.PFS_StateValueSelector_1", "$.Parameters.PFS_StateFailsafeMode_1"]),
            ];
        }

        /// <summary>
        /// Menu for the first pulse/frequency/state instance. It uses a fixed item list with no
        /// label or dependency attributes, so its items do not change with parameter values.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PulseFrequencyState_Menu_Instance_1_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(PulseFrequencyState_Menu_Instance_1_MenuItemsList)),
            ];
        }

        /// <summary>
        /// First of three totalizer instance menus. The three methods differ only in the instance
        /// number inside the item list type name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_1_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_1_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Second totalizer instance menu. It has the same attributes as instance 1, with the
        /// instance 2 item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_2_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_2_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Third totalizer instance menu. Adding a fourth instance means adding a matching method
        /// and a _4_MenuItemsList type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_3_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_3_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Menu for HART input instance 1. It uses the same per-instance attributes: NoConstraints,
        /// submenu style, standard access and a fixed item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTInput_Menu_Instance_1_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(HARTInput_Menu_Instance_1_MenuItemsList)),
            ];
        }

        /// <summary>
        /// First of three burst message instance menus. Each one binds its own item list type by
        /// instance number.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_1_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_1_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Burst message instance 2. It has the same attributes as instance 1, with the instance 2
        /// item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_2_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_2_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Burst message instance 3. It has the same attributes as instance 1, with the instance 3
        /// item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_3_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_3_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Menu for current output instance 1. It uses the standard per-instance attributes and a
        /// fixed item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CurrentOutput_Menu_Instance_1_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(CurrentOutput_Menu_Instance_1_MenuItemsList)),
            ];
        }

        /// <summary>
        /// Menu for supervision instance 1. It uses the same per-instance attributes as the other
        /// instance menus in this region.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Supervision_Menu_Instance_1_Attrs() {
            return
            [
                new NoConstraintsAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SUBMENU),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.STANDARD),
                new ConstantEDDMenuValueListAttribute(typeof(Supervision_Menu_Instance_1_MenuItemsList)),
            ];
        }

        #endregion
    }
}
