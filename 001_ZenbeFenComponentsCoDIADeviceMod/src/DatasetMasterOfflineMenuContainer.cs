/*
 * Static factory methods build the decorator attribute arrays that describe the menus and pages of
 * an offline device model, one array per menu. Every call returns a newly allocated array, so no
 * two callers share attribute instances. Each array points at its menu's items-list type through
 * typeof and adds markers for constraint handling, style, access and labelling. The later page
 * factories also add a UserLevelValidityAttribute that pairs a small number with
 * _String_Parameters_LocalUserLevel. Because these methods are static, that member must be
 * reachable without an instance.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.MethodObjects;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.DeviceSpecific;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Structures;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Structures.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Utilities;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Interfaces;
using CoDIA.Extension.Interfaces;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.BasicDeviceApplicationBuilder;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.DeviceSpecific.RecommendedUsage;
using CoDIA.Extension.EDDDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {
        #region AttributeCreation Functions

        /// <summary>
        /// Returns a two-element array: the NoConstraintsAttribute marker and the value list.
        /// Unlike the three factories after it, it sets no menu style. None of the first four
        /// factories adds a label or a user-level condition.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] OfflineIdentificationAreaMenu_Attrs()
        {
            // The typeof argument links this menu to OfflineIdentificationAreaMenuItemsList.
            // Renaming or removing that type breaks the compile here rather than failing at run
            // time.
            return new DataObjectDecoratorAttributeBase[] {
                new NoConstraintsAttribute(),
                new ConstantEDDMenuValueListAttribute(typeof(OfflineIdentificationAreaMenuItemsList))};
        }

        /// <summary>
        /// This has the same shape as the identification-area menu, plus a style given as a plain
        /// string instead of an EnumMenuStyle value.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] OfflineIdentificationAreaParameters_Attrs()
        {
            // The style text must match a style name that the consumer of
            // ConstantEDDMenuStyleAttribute recognises. A typo is not caught by the compiler,
            // unlike the enum styles used further down.
            return new DataObjectDecoratorAttributeBase[] {
                new NoConstraintsAttribute(),
                new ConstantEDDMenuValueListAttribute(typeof(OfflineIdentificationAreaParameterItemsList)),
                new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_PARAMETERS")};
        }

        /// <summary>
        /// This follows the same three-attribute pattern as the parameters area, differing only in
        /// the items-list type and the style string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageLeft_Attrs()
        {
            // Left and right image menus share every attribute kind. Keep them in step when adding
            // an attribute to one.
            return new DataObjectDecoratorAttributeBase[] {
                new NoConstraintsAttribute(),
                new ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageLeftItemsList)),
                new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_LEFT_IMAGE")};
        }

        /// <summary>
        /// This mirrors the left-image factory, with IdentificationAreaMenuImageRightItemsList and
        /// its own style string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageRight_Attrs()
        {
            // The style string here is the only textual difference from the left-image array
            // besides the items-list type.
            return new DataObjectDecoratorAttributeBase[] {
                new NoConstraintsAttribute(),
                new ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageRightItemsList)),
                new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_RIGHT_IMAGE")};
        }

        /// <summary>
        /// Builds the root page that carries the device image. It uses EDDMenuConstraintAttribute,
        /// a navigation-bar style, ALTER_MENUS access and a label, but no
        /// UserLevelValidityAttribute, so it is not gated by _String_Parameters_LocalUserLevel.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] RootPageWithDeviceImage_Attrs()
        {
            // The label is built from the DeviceModelResources set, a key, an identifier string
            // and two inline texts. This shares its resource key and texts with the offline device
            // menu below and differs only in the identifier string.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Root_PageWithImage_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Promag100_Offline", "e71a282e-2a35-e6f4-0f3c-06e8c0c7c6be", "Promag 100", "Offline menu")};
        }

        /// <summary>
        /// Builds the top offline menu. It is the only factory here that includes
        /// ConstantEDDMenuEntryRootAttribute, and the only one using CX_MENU_STYLE_MAIN.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] OfflineDeviceMenu_Attrs()
        {
            // The value list names RootOfflineMenuItemsList. Like the root image page, this menu
            // has no user-level condition.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CX_MENU_STYLE_MAIN),
                new ConstantEDDMenuValueListAttribute(typeof(RootOfflineMenuItemsList)),
                new ConstantEDDMenuEntryRootAttribute(),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantLabelAttribute("DeviceModelResources", "Promag100_Offline", "e71a282e-2a35-e6f4-0f3c-06e5c4ced6be", "Promag 100", "Offline menu")};
        }

        /// <summary>
        /// This is the first of the page factories that all add a UserLevelValidityAttribute. They
        /// follow one template: constraint, optional NotPrintableAttribute, style, ALTER_MENUS
        /// access, value list, label and user level.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ArbitraryUnitsPage_23068010_358753815_1_Attrs()
        {
            // This page passes 1 with _String_Parameters_LocalUserLevel, the value used by most
            // pages. Its description text is the generic placeholder shared by many labels.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ArbitraryUnitsPage_23068010_358753815_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "UserSpecificUnits", "1b283221-0a3b-f448-41f4-bfbabec180d1", "User-specific units", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Display page with a navigation-bar style. It has the same attribute set and user-level
        /// number as the units page; only the items-list type and label differ.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DisplayPage_35783678_1153713834_1_Attrs()
        {
            // The label key and identifier are unique to this page among the factories shown.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayPage_35783678_1153713834_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "9c02b5db-0203-b892-afbe-2c1b2e362764", "Display", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// This is the only factory that passes 5 to UserLevelValidityAttribute. It is also one of
        /// four that add NotPrintableAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_MSPTestPointsPage_37763752_235662438_1_Attrs()
        {
            // NotPrintableAttribute sits before the style entry here, as in the other three
            // factories that use it.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new NotPrintableAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_MSPTestPointsPage_37763752_235662438_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_MSPTestPointsPage", "60ab8494-79a7-877b-174c-2b1d2cf9b73b", "MSPTestPointsPage", "no description available"),
                new UserLevelValidityAttribute(5, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Second device-information page, navigation-bar style, user-level number 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTDeviceInfoPage2_63136101_1961183064_1_Attrs()
        {
            // The label description holds free text rather than the generic placeholder. Changing
            // it changes only this literal, not the resource key.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTDeviceInfoPage2_63136101_1961183064_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX_2", "ee442215-3717-ec11-1250-0d0d10af959f", "Device information 2", "Tooling Page #36.2      >HART<"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// One of four factories using MENU_EXPERT_VIEW instead of the navigation-bar style. The
        /// others are the settings, administration and electrode-cleaning menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalizersExpert_82923521_470353988_1_Attrs()
        {
            // This shares the TotalizerX resource key and the Totalizer text with the totalizers
            // expert page below. Editing that resource entry affects both, while their identifier
            // strings and styles stay different.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_EXPERT_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalizersExpert_82923521_470353988_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "a5d6bfbb-d2d1-b9df-de05-d9bcb1a082bc", "Totalizer", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Combines MENU_EXPERT_VIEW, NotPrintableAttribute and user-level number 4. That is the
        /// only factory mixing the expert style with a non-printable marker.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_AmpSettings_96644608_1594876506_1_Attrs()
        {
            // The value 4 here matches the plant-formula names and values pages, the only other
            // factories passing 4. All three are also marked not printable.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new NotPrintableAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_EXPERT_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_AmpSettings_96644608_1594876506_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Settings", "b1fcdde4-0315-b59f-a1dd-2d193836075a", "Settings", "no description available"),
                new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Plant-formula names page: navigation-bar style, not printable, user-level number 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulaNames_103143768_324958438_1_Attrs()
        {
            // Its items list is Offline_PlantFormulaNames_103143768_324958438_1_MenuItemsList. The
            // values page further down shares the trailing number group 324958438 in its name.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new NotPrintableAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulaNames_103143768_324958438_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Names", "86cdcbb2-cfd1-ad9c-c70c-c3d65f241f6d", "Names", "no description available"),
                new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Expert page using the navigation-bar style despite its name. Its style is
        /// MENU_NAV_BAR_FOR_DISPLAY_VIEW, not MENU_EXPERT_VIEW.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ExpertPage_112223848_2144664700_1_Attrs()
        {
            // This uses user-level number 1 and the Expert resource key.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ExpertPage_112223848_2144664700_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Expert", "dabefae8-f1fe-9331-3965-2f1b40371467", "Expert", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// HART info page, navigation-bar style, user-level number 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInfoPage_112462337_257645326_1_Attrs()
        {
            // As with the second device-information page, the description is a custom literal
            // rather than the shared placeholder.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInfoPage_112462337_257645326_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "HARTInfo", "abeed8a2-dae8-9bcd-9dd5-301e09170640", "HART info", "Tooling Page #80"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// This is the navigation-bar counterpart of the expert-view totalizer menu. It reuses the
        /// TotalizerX key with a different identifier string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalizersExpertPage_113843373_82923521_1_Attrs()
        {
            // Apart from the style, the identifier and the items-list type, this array matches
            // Offline_TotalizersExpert_82923521_470353988_1_Attrs entry for entry.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalizersExpertPage_113843373_82923521_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "0e4818b5-cda7-97a1-c9f7-dcb8c5d7ae0b", "Totalizer", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Administration menu in expert-view style with user-level number 1. It is not marked not
        /// printable.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Administration_121608337_1645818079_1_Attrs()
        {
            // Its name ends in the number group 1645818079, which the electrode-cleaning menu
            // shares. Both also use MENU_EXPERT_VIEW.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_EXPERT_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_Administration_121608337_1645818079_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Administration", "123c3bbc-e7e2-badc-dcfe-938aa0a481d8", "Administration", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Calibration page, navigation-bar style, user-level number 1, with no printing
        /// restriction.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CalibrationPage_122689261_588563044_1_Attrs()
        {
            // The value list names Offline_CalibrationPage_122689261_588563044_1_MenuItemsList.
            // That type must exist alongside this class for the typeof to compile.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_CalibrationPage_122689261_588563044_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "Calibration", "acbac9ae-f5de-9ecd-d5f8-ca79a19d8ccb", "Calibration", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Calculated-values page: navigation-bar style, not printable, user-level number 4. Its
        /// attribute set matches the plant-formula names page apart from the items-list type and
        /// label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulaValues_125914508_324958438_1_Attrs()
        {
            // The label key here is CalculatedValues, so the page's display text comes from a
            // different resource entry than the names page.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new NotPrintableAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_NAV_BAR_FOR_DISPLAY_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulaValues_125914508_324958438_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "CalculatedValues", "e6361f18-3d42-eb29-a9fe-dab8e8bc81df", "Calculated values", "no description available"),
                new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel)};
        }

        /// <summary>
        /// Electrode-cleaning menu, the last factory in this region. It uses MENU_EXPERT_VIEW and
        /// user-level number 1, with no NotPrintableAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1_Attrs()
        {
            // A new page factory added here should follow the same entry order and return a fresh
            // array, so that no caller mutates an attribute instance another caller holds.
            return new DataObjectDecoratorAttributeBase[] {
                new EDDMenuConstraintAttribute(),
                new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU_EXPERT_VIEW),
                new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ALTER_MENUS),
                new ConstantEDDMenuValueListAttribute(typeof(Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1_MenuItemsList)),
                new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "bcaea9b7-b9d0-6b70-8035-e2e9e0eff93f", "Electrode cleaning circuit", "no description available"),
                new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)};
        }
        #endregion

    }
}
