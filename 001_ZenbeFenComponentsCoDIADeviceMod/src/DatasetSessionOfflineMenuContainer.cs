/*
 * Describes the offline menu tree of a HART offline session as sets of decorator attributes, one
 * set per menu node. Each private static method builds and returns a new
 * DataObjectDecoratorAttributeBase array, so no state is shared between calls and nothing one
 * caller changes in an array reaches another. The four menu-item methods pair
 * NoConstraintsAttribute with a value list type and, in three of them, a string style. The sixteen
 * container methods use EDDMenuConstraintAttribute, an EnumMenuStyle value,
 * EnumMenuMethodAccess.None, a value list type and a label whose first argument is always
 * "DeviceModelResources". The fourteen Offline_ containers also end with a
 * UserLevelValidityAttribute read against _String_Parameters_LocalUserLevel.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstraintsAttributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Interfaces.DataObjects;
using CoDIA.Extension.Interfaces.DataObjects.Constraints;
using CoDIA.Extension.EDDDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary> 
    /// This is the DataObject-class belonging to the 'offline menu container'.
    /// </summary>
    public partial class DatasetSessionOfflineMenuContainer
        : global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.HARTOfflineSessionBase
    {
        #region Menu Items
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // Device Specific Menu:
        // OfflineIdentificationAreaMenu
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] OfflineIdentificationAreaMenu_Attrs()
        {
            // Returns exactly two attributes: NoConstraintsAttribute and a value list that points
            // at OfflineIdentificationAreaMenuItemsList through typeof. It is the only one of the
            // four menu-item methods with no ConstantEDDMenuStyleAttribute, so this entry carries
            // no style at all. The trailing comma before the closing brace is legal in a C# array
            // initializer and adds no element, so the array length here is two. That length is
            // two, not three.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new NoConstraintsAttribute(),

                                                            new ConstantEDDMenuValueListAttribute(typeof(OfflineIdentificationAreaMenuItemsList)),

                                                    };
        }
        #endregion

        #region Menu Items
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // Device Specific Menu:
        // OfflineIdentificationAreaParameters
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] OfflineIdentificationAreaParameters_Attrs()
        {
            // Returns three attributes. The style is passed to ConstantEDDMenuStyleAttribute as a
            // plain string, not as an EnumMenuStyle member as in the container methods below, so
            // this uses the string overload of that constructor. Nothing in this method checks the
            // string, so a typo in it still compiles and shows up only wherever the style is
            // matched. The three string styles in this file are all different from each other.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new NoConstraintsAttribute(),

                                                            new ConstantEDDMenuValueListAttribute(typeof(OfflineIdentificationAreaParameterItemsList)),

                                                             new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_PARAMETERS"),

                                                    };
        }
        #endregion

        #region Menu Items
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // Device Specific Menu:
        // OfflineIdentificationAreaMenuImageLeft
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageLeft_Attrs()
        {
            // Same three-attribute shape as the parameters entry above: no constraints, a value
            // list type, and a string style. The method name drops the leading "Offline" that
            // appears in the ddl name quoted above it, so search by method name, not by the ddl
            // name, when tracing this entry. Its right-hand twin below differs only in the list
            // type and in the style string.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new NoConstraintsAttribute(),

                                                            new ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageLeftItemsList)),

                                                            new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_LEFT_IMAGE"),

                                                    };
        }
        #endregion

        #region Menu Items
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // Device Specific Menu:
        // OfflineIdentificationAreaMenuImageRight
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageRight_Attrs()
        {
            // Mirror of the left-image method: it has the same attribute types in the same order,
            // and only the value list type and the style string change. If one of the pair gains
            // or loses an attribute, the other probably needs the same edit to keep the two
            // entries alike. As with the left one, the method name lacks the "Offline" prefix of
            // the ddl name.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new NoConstraintsAttribute(),

                                                            new ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageRightItemsList)),

                                                            new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_RIGHT_IMAGE"),

                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // Device Specific Menu:
        // Root_PageWithImage
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] RootPageWithDeviceImage_Attrs()
        {
            // The first container: it swaps NoConstraintsAttribute for EDDMenuConstraintAttribute
            // and adds EnumMenuStyle.View and EnumMenuMethodAccess.None. The extra parentheses
            // around the style and access objects change nothing in C#. Its label uses the same
            // key and text strings as OfflineDeviceMenu's label, but a different identifier
            // string, so the two labels stay distinct entries. Unlike the Offline_ pages, it has
            // no UserLevelValidityAttribute.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Root_PageWithImage_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Promag100_Offline", "e71a282e-2a35-e6f4-0f3c-06e8c0c7c6be", "Promag 100", "Offline menu"),

                                                    };
        }
        #endregion

        #region Menu Items
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // Device Specific Menu:
        // OfflineDeviceMenu
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] OfflineDeviceMenu_Attrs()
        {
            // The only method in this file with EnumMenuStyle.NavigationList and the only one with
            // ConstantEDDMenuEntryRootAttribute. Its attributes come in a different order from the
            // other containers: the value list comes before the root marker, and the access
            // attribute comes after both. Its label repeats the key and text of the root page's
            // label but has its own identifier string. There is no user-level attribute here.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.NavigationList)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(RootOfflineMenuItemsList)),

                                                             new ConstantEDDMenuEntryRootAttribute(),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Promag100_Offline", "e71a282e-2a35-e6f4-0f3c-06e5c4ced6be", "Promag 100", "Offline menu"),

                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_ArbitraryUnitsPage-23068010-358753815-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_ArbitraryUnitsPage_23068010_358753815_1_Attrs()
        {
            // Sets the pattern that the Offline_ containers follow: constraint, View style, access
            // None, value list, label, then UserLevelValidityAttribute(1,
            // _String_Parameters_LocalUserLevel). The method name is the ddl menu name with each
            // hyphen turned into an underscore, because a hyphen cannot appear in a C# identifier.
            // The label's last string is the literal "no description available", which is repeated
            // on most pages here.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_ArbitraryUnitsPage_23068010_358753815_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "UserSpecificUnits", "1b283221-0a3b-f448-41f4-bfbabec180d1", "User-specific units", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_DisplayPage-35783678-1153713834-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_DisplayPage_35783678_1153713834_1_Attrs()
        {
            // Same shape and same first argument of 1 as the arbitrary-units page; only the value
            // list type and the label strings differ. Because the second argument of
            // UserLevelValidityAttribute is the same _String_Parameters_LocalUserLevel on every
            // page, the first number is the only thing that sets one page's user-level rule apart
            // from another's. For this page that number is 1.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayPage_35783678_1153713834_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "9c02b5db-0203-b892-afbe-2c1b2e362764", "Display", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_MSPTestPointsPage-37763752-235662438-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_MSPTestPointsPage_37763752_235662438_1_Attrs()
        {
            // Adds NotPrintableAttribute right after the constraint and passes 5 to
            // UserLevelValidityAttribute, the largest first argument in this file. Across the
            // fourteen Offline_ pages, NotPrintableAttribute appears on exactly the four whose
            // first argument is not 1: this one (5) and the amplifier settings, plant formula
            // names and plant formula values pages (4). Adding or removing one of these pages'
            // attributes breaks that match.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_MSPTestPointsPage_37763752_235662438_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_MSPTestPointsPage", "60ab8494-79a7-877b-174c-2b1d2cf9b73b", "MSPTestPointsPage", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(5, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_HARTDeviceInfoPage2-63136101-1961183064-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_HARTDeviceInfoPage2_63136101_1961183064_1_Attrs()
        {
            // Uses the usual View page shape with a first argument of 1. Its label's last string
            // is descriptive text instead of "no description available". That text, including the
            // spaces and the angle-bracket characters, goes to the attribute exactly as written,
            // so any edit to it changes the stored text directly. The method name keeps "Page2"
            // from the ddl name.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTDeviceInfoPage2_63136101_1961183064_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX_2", "ee442215-3717-ec11-1250-0d0d10af959f", "Device information 2", "Tooling Page #36.2      >HART<"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_TotalizersExpert_82923521-470353988-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_TotalizersExpert_82923521_470353988_1_Attrs()
        {
            // One of four containers styled EnumMenuStyle.DebugRoot instead of View. The other
            // three are the amplifier settings, administration and electrode cleaning circuit
            // pages. Its label uses the key "TotalizerX" and text "Totalizer", the same as the
            // totalizers-expert page further down, but a different identifier string. This keeps
            // the two labels apart even though they share a key.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.DebugRoot)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalizersExpert_82923521_470353988_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "a5d6bfbb-d2d1-b9df-de05-d9bcb1a082bc", "Totalizer", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_AmpSettings_96644608-1594876506-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_AmpSettings_96644608_1594876506_1_Attrs()
        {
            // The only container that combines DebugRoot style with NotPrintableAttribute. Its
            // UserLevelValidityAttribute has a first argument of 4, as the two plant formula pages
            // do. NotPrintableAttribute sits second, right after the constraint, in the same place
            // it takes on the other three non-printable pages. The ddl name uses an underscore
            // before its numeric part, and the method name changes only the remaining hyphens.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.DebugRoot)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_AmpSettings_96644608_1594876506_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Settings", "b1fcdde4-0315-b59f-a1dd-2d193836075a", "Settings", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_PlantFormulaNames_103143768-324958438-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulaNames_103143768_324958438_1_Attrs()
        {
            // View style, NotPrintableAttribute, and a first argument of 4. The plant formula
            // values page below has the same attribute set, with only the value list type and the
            // label strings changed. The two ddl names also end in the same numeric group, so
            // check both methods when the user-level number or the printability of either page
            // changes.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulaNames_103143768_324958438_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Names", "86cdcbb2-cfd1-ad9c-c70c-c3d65f241f6d", "Names", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_ExpertPage-112223848-2144664700-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_ExpertPage_112223848_2144664700_1_Attrs()
        {
            // Standard View page with access None and a first argument of 1. It has the same
            // attribute types, order and user-level number as the display and calibration pages.
            // Only the value list type and the label strings, which here are the key and text
            // "Expert", set this container apart. The label's last string is "no description
            // available".
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_ExpertPage_112223848_2144664700_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Expert", "dabefae8-f1fe-9331-3965-2f1b40371467", "Expert", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_HARTInfoPage-112462337-257645326-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_HARTInfoPage_112462337_257645326_1_Attrs()
        {
            // Standard View page with a first argument of 1. Like the second device-information
            // page, it has a short descriptive last label string instead of "no description
            // available". Its label key and text are both set here, and the identifier string is
            // distinct from every other label in this file. This page has no
            // NotPrintableAttribute.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInfoPage_112462337_257645326_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "HARTInfo", "abeed8a2-dae8-9bcd-9dd5-301e09170640", "HART info", "Tooling Page #80"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_TotalizersExpertPage-113843373-82923521-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_TotalizersExpertPage_113843373_82923521_1_Attrs()
        {
            // Shares its label key and text with the totalizers-expert container above but uses
            // EnumMenuStyle.View instead of DebugRoot. It also has a different identifier string,
            // so the two entries stay separate and are not merged. Its user-level first argument
            // is 1, and it has no NotPrintableAttribute. The ddl name's second numeric group
            // matches the first group of that DebugRoot container's name.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalizersExpertPage_113843373_82923521_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "0e4818b5-cda7-97a1-c9f7-dcb8c5d7ae0b", "Totalizer", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_Administration-121608337-1645818079-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_Administration_121608337_1645818079_1_Attrs()
        {
            // DebugRoot container with a first argument of 1. This shows that DebugRoot style and
            // user level vary independently here: the amplifier settings page pairs DebugRoot with
            // 4, and this one pairs it with 1. This page has no NotPrintableAttribute. Its ddl
            // name ends in the same numeric group as the electrode cleaning circuit page.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.DebugRoot)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_Administration_121608337_1645818079_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Administration", "123c3bbc-e7e2-badc-dcfe-938aa0a481d8", "Administration", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_CalibrationPage-122689261-588563044-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_CalibrationPage_122689261_588563044_1_Attrs()
        {
            // Standard View page with access None, a value list type, a label keyed "Calibration",
            // and UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel). It has no
            // NotPrintableAttribute, so it is not one of the four pages marked that way. Apart
            // from its list type and label strings, its attributes match the display and expert
            // pages.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_CalibrationPage_122689261_588563044_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "Calibration", "acbac9ae-f5de-9ecd-d5f8-ca79a19d8ccb", "Calibration", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_PlantFormulaValues_125914508-324958438-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulaValues_125914508_324958438_1_Attrs()
        {
            // Twin of the plant formula names page. It has the same NotPrintableAttribute, View
            // style, access None and first argument of 4; only the value list type and the
            // "CalculatedValues" label differ. If the user-level number or printability changes on
            // one of these two pages, the other page does not follow on its own, because each
            // method builds its own array.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                    new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.View)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulaValues_125914508_324958438_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "CalculatedValues", "e6361f18-3d42-eb29-a9fe-dab8e8bc81df", "Calculated values", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion

        #region Menu Container
        #region ORIGINAL_DOCUMENTATION { as provided in original ddl file for creating this property }

        // Original ddl code:
        /*
        // EDDL NON-STANDARD Menu:
        // Offline_ElectrodeCleaningCircuitry-135147147-1645818079-1
        */
        #endregion // ORIGINAL_DOCUMENTATION

        private static DataObjectDecoratorAttributeBase[] Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1_Attrs()
        {
            // The last container: DebugRoot style, access None, and a first argument of 1, the
            // same as the administration page. It has no NotPrintableAttribute. Like every method
            // here it builds a fresh array on each call, and its label uses the shared
            // "DeviceModelResources" first argument with its own key, identifier string and text.
            return new DataObjectDecoratorAttributeBase[] {

                                                            new EDDMenuConstraintAttribute(),

                                                           (new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.DebugRoot)),

                                                          (new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.None)),

                                                            new ConstantEDDMenuValueListAttribute(typeof(Offline_ElectrodeCleaningCircuitry_135147147_1645818079_1_MenuItemsList)),

                                                             new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "bcaea9b7-b9d0-6b70-8035-e2e9e0eff93f", "Electrode cleaning circuit", "no description available"),

                                                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel )
                                                    };
        }
        #endregion
    }
}
