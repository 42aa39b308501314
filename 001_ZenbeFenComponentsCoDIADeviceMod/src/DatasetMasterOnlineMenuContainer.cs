/*
 * Supplies the decorator-attribute arrays for the online menu dataset's images and menus, one
 * static factory method per data object of this partial device-model class. Each method allocates
 * a fixed-length array, fills it in index order and returns it, so every call yields fresh
 * attribute objects. The category images for failure, maintenance, check, out-of-specification and
 * not-categorized pair a dynamic image path with a DependencyAttribute over the same five
 * event-category parameters. The OK and header images use constant paths. The menu methods combine
 * a constraint, a style, an access mode, a value-list type and a label, and the page menus also
 * add a UserLevelValidityAttribute tied to _String_Parameters_LocalUserLevel.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA;
    using global::CoDIA.Extension.DataTypes;
    using global::CoDIA.Extension.EDDDataTypes;
    using global::CoDIA.Extension.Interfaces;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.Modelling;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ReferenceAccess;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Visuals;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Parameters;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ReferenceAccess.Variables;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ReferenceAccess.Collections;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ReferenceAccess.Arrays;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ReferenceAccess.References;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    
    
    /// Container for dataset MasterOnlineMenu.
    public partial class DatasetMasterOnlineMenuContainer : HARTOnlineDeviceModelBase {
        
        /// <summary>
        /// Builds the OK category image attributes: no constraints and a constant image path, with
        /// no DependencyAttribute, so unlike the other category images its path is not linked to
        /// the event-category parameters. The array length of 2 must equal the number of
        /// assignments, and adding an attribute without raising it makes the new index throw
        /// IndexOutOfRangeException.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] FMCS_Ok_DiagnosticImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[2];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDImagePathAttribute("ImageResources", "ok.gif");
            
            return __attrs;
        }
        
        /// <summary>
        /// Builds the Failure image attributes with the three-slot layout shared by the dynamic
        /// category images: index 0 holds the constraints, index 1 the image path and index 2 the
        /// dependency. The path uses DynamicEDDImagePathAttribute rather than the constant form.
        /// The dependency names FMCS_Failure_DiagnosticImage_DiagnosisDep as its handler type.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] FMCS_Failure_DiagnosticImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_failure.gif");
            // The dependency lists SPV_DiagItem1EventCategory_1 through
            // SPV_DiagItem5EventCategory_1 as "$.Parameters." paths, five in all. The Maintenance,
            // Check, Out-of-specification and Not-categorized images list the identical five, so
            // adding or removing a parameter here has to be repeated in those four methods to keep
            // the images depending on the same inputs.
            __attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Failure_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return __attrs;
        }
        
        /// <summary>
        /// Maintenance image, with the same three-slot layout as the Failure image. It differs only
        /// in the image file and in its dependency handler type,
        /// FMCS_Maintenance_DiagnosticImage_DiagnosisDep.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] FMCS_Maintenance_DiagnosticImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_maintenance_gray.gif");
            __attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Maintenance_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return __attrs;
        }
        
        /// <summary>
        /// Check image, with the same three-slot layout. Its dependency handler type is
        /// FMCS_Check_DiagnosticImage_DiagnosisDep, and it lists the same five event-category
        /// parameter paths.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] FMCS_Check_DiagnosticImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_check.gif");
            __attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Check_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return __attrs;
        }
        
        /// <summary>
        /// Out-of-specification image, with the same three-slot layout. Its handler type is
        /// FMCS_Out_Of_Specification_DiagnosticImage_DiagnosisDep, and it lists the same five
        /// parameter paths as the other dynamic category images.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] FMCS_Out_Of_Specification_DiagnosticImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_outofspec.gif");
            __attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Out_Of_Specification_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return __attrs;
        }
        
        /// <summary>
        /// This is the not-categorized image. Like the other category images, its dynamic path
        /// depends on the five event-category parameters.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] FMCS_NotCategorized_DiagnosticImage_Attrs () {
            // Three slots in the same order as the other dynamic images. The handler type at index
            // 2 is FMCS_NotCategorized_DiagnosticImage_DiagnosisDep.
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_notcategorized.gif");
            __attrs[2] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_NotCategorized_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return __attrs;
        }
        
        /// <summary>
        /// Header image attributes: no constraints, NotPrintableAttribute and a constant image
        /// path. Because NotPrintableAttribute takes index 1, the path sits at index 2 here,
        /// whereas the OK image has it at index 1. No dependency is declared, so the image path is
        /// fixed.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] NE107_header_DiagnosticImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            __attrs[2] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDImagePathAttribute("ImageResources", "statussignal.gif");
            return __attrs;
        }
        
        /// <summary>
        /// Failure diagnostic page menu, built from five attributes: a menu constraint, METHOD
        /// style, PRESENTING access, the value-list type
        /// Root_DiagnosticPageContent_Failure_MenuItemsList and a label. The other diagnostic page
        /// menus below use this same order and differ only in the value-list type and the label
        /// arguments.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_Failure_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.METHOD);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_Failure_MenuItemsList));
            // The label takes the resource set "DeviceModelResources", the key "Failure", a fixed
            // id string and two literal texts. Changing the key alters which resource entry is
            // named, independent of the literal texts.
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Failure", "bbeef796-a08f-3b43-6d94-78684e565194", "Failure (F)", "Failure");
            return __attrs;
        }
        
        /// <summary>
        /// Maintenance diagnostic page menu. It uses the same five-slot layout as the Failure page,
        /// with Root_DiagnosticPageContent_Maintenance_MenuItemsList as its value list and the
        /// label key "MaintenanceRequired".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_Maintenance_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.METHOD);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_Maintenance_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "MaintenanceRequired", "0a3b36fe-03f2-abc3-edfb-ea9ed7cfecea", "Maintenance required (M)", "Failure");
            return __attrs;
        }
        
        /// <summary>
        /// Function-check diagnostic page menu. It uses the same five-slot layout, with
        /// Root_DiagnosticPageContent_Check_MenuItemsList as its value list and the label key
        /// "FunctionCheck".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_Check_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.METHOD);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_Check_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "FunctionCheck", "c2f2daf8-06d9-9161-6d83-4f6b5562798f", "Function check (C)", "Failure");
            return __attrs;
        }
        
        /// <summary>
        /// Out-of-specification diagnostic page menu. It uses the same five-slot layout, with
        /// Root_DiagnosticPageContent_OutOfSpec_MenuItemsList as its value list and the label key
        /// "EventOutOfSpecification".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_OutOfSpec_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.METHOD);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_OutOfSpec_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "EventOutOfSpecification", "2c415a57-514e-103f-4c3d-26084e283a76", "Out of specification (S)", "Failure");
            return __attrs;
        }
        
        /// <summary>
        /// Not-categorized diagnostic page menu. It uses the same five-slot layout, with
        /// Root_DiagnosticPageContent_NotCategorized_MenuItemsList as its value list and the label
        /// key "NotCategorized".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_NotCategorized_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.METHOD);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_NotCategorized_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "NotCategorized", "1af4e8d9-fbde-7cc3-f2d7-d5ede3d9ddf7", "Not categorized ", "Failure");
            return __attrs;
        }
        
        /// <summary>
        /// OK diagnostic page menu. It uses the same METHOD style and PRESENTING access as the
        /// category pages, with Root_DiagnosticPageOk_MenuItemsList as its value list and the label
        /// key "OK_UpperCase".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageOk_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.METHOD);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageOk_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "OK_UpperCase", "a3e6fbfa-0fdc-90dd-ce8b-686151504e62", "OK", "Failure");
            return __attrs;
        }
        
        /// <summary>
        /// Identification area menu with only two attributes: NoConstraintsAttribute in place of
        /// EDDMenuConstraintAttribute, plus a value list. It sets no style, access or label, unlike
        /// the page menus in this class.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] OnlineIdentificationAreaMenu_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[2];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new ConstantEDDMenuValueListAttribute(typeof(OnlineIdentificationAreaMenuItemsList));
            return __attrs;
        }
        
        /// <summary>
        /// Identification area parameters. The style is passed as the string
        /// "IDENTIFICATION_AREA_PARAMETERS" through the string overload of
        /// ConstantEDDMenuStyleAttribute rather than as an EnumMenuStyle value. The item list comes
        /// from OnlineIdentificationAreaParameterItemsList.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] OnlineIdentificationAreaParameters_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new ConstantEDDMenuValueListAttribute(typeof(OnlineIdentificationAreaParameterItemsList));
            __attrs[2] = new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_PARAMETERS");
            return __attrs;
        }
        
        /// <summary>
        /// Left image of the identification area. It uses the same three-slot layout as the
        /// parameters menu, with the string style "IDENTIFICATION_AREA_LEFT_IMAGE" and the value
        /// list IdentificationAreaMenuImageLeftItemsList.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageLeft_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageLeftItemsList));
            __attrs[2] = new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_LEFT_IMAGE");
            return __attrs;
        }
        
        /// <summary>
        /// Right image of the identification area. It matches the left image except for the string
        /// style "IDENTIFICATION_AREA_RIGHT_IMAGE" and the value list
        /// IdentificationAreaMenuImageRightItemsList.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageRight_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[3];
            __attrs[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            __attrs[1] = new ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageRightItemsList));
            __attrs[2] = new ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_RIGHT_IMAGE");
            return __attrs;
        }
        
        /// <summary>
        /// Root page that carries the device image. It uses MENU style, PRESENTING access and the
        /// Root_PageWithImage_MenuItemsList items. Its label uses the same key, "Promag100_Online",
        /// as OnlineDeviceMenu but a different id string, so editing one label leaves the other
        /// unchanged.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] RootPageWithDeviceImage_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[5];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Root_PageWithImage_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Promag100_Online", "e7222e2b-2f2c-d312-0f41-e1f9c6c561be", "Promag 100", "Online menu");
            return __attrs;
        }
        
        /// <summary>
        /// Entry menu of the online view, built from six attributes. It is the only method here
        /// that sets MAIN_MENU style and ConstantEDDMenuEntryRootAttribute. Its order also differs
        /// from the other menus: the value list RootOnlineMenuItemsList is at index 2, the entry
        /// root at 3 and the access at 4, so code that adds an attribute must extend the array to
        /// length 7.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] OnlineDeviceMenu_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[6];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MAIN_MENU);
            __attrs[2] = new ConstantEDDMenuValueListAttribute(typeof(RootOnlineMenuItemsList));
            __attrs[3] = new ConstantEDDMenuEntryRootAttribute();
            __attrs[4] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "Promag100_Online", "e7222e2b-2f2c-d312-0f41-defdcdd561be", "Promag 100", "Online menu");
            return __attrs;
        }
        
        /// <summary>
        /// Main electronic temperature page. It has the five menu attributes in the usual order
        /// plus a sixth, a UserLevelValidityAttribute built from 1 and
        /// _String_Parameters_LocalUserLevel. The array length is 6 to hold that extra slot.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Online_MainElectronicTempPage_19910118_1377815273_1_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[6];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MainElectronicTempPage_19910118_1377815273_1_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "MainElectronicTemperature", "839590b0-463a-f5f3-fb0b-350b2ff84939", "Main electronic temperature", "no description available");
            // The same pair of arguments, 1 and _String_Parameters_LocalUserLevel, appears on the
            // user-specific units and display pages. Only the MSP test points page passes 5
            // instead, with the same parameter reference.
            __attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return __attrs;
        }
        
        /// <summary>
        /// User-specific units page, with the same six-slot layout as the temperature page. Its
        /// value list is Online_ArbitraryUnitsPage_23068010_358753815_1_MenuItemsList and its label
        /// key is "UserSpecificUnits".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Online_ArbitraryUnitsPage_23068010_358753815_1_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[6];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ArbitraryUnitsPage_23068010_358753815_1_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "UserSpecificUnits", "1f23f33e-3578-2bc7-c2e3-c9c88f8aaacc", "User-specific units", "no description available");
            __attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return __attrs;
        }
        
        /// <summary>
        /// Display page, with the same six-slot layout and user-level arguments as the two pages
        /// above. Its value list is Online_DisplayPage_35783678_1153713834_1_MenuItemsList and its
        /// label key is "DisplayX".
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Online_DisplayPage_35783678_1153713834_1_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[6];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU);
            __attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DisplayPage_35783678_1153713834_1_MenuItemsList));
            __attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "a2ddeb06-f8c2-9991-2f44-393d361d2ca6", "Display", "no description available");
            __attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return __attrs;
        }
        
        /// <summary>
        /// MSP test points page, built from seven attributes. NotPrintableAttribute is inserted at
        /// index 1, which shifts style, access, value list, label and user level to indexes 2
        /// through 6. This page's UserLevelValidityAttribute passes 5 where the other three pages
        /// pass 1.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] Online_MSPTestPointsPage_37763752_235662438_1_Attrs () {
            DataObjectDecoratorAttributeBase[] __attrs = new DataObjectDecoratorAttributeBase[7];
            __attrs[0] = new EDDMenuConstraintAttribute();
            __attrs[1] = new NotPrintableAttribute();
            __attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENU);
            __attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.PRESENTING);
            __attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_MSPTestPointsPage_37763752_235662438_1_MenuItemsList));
            __attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_MSPTestPointsPage", "719663aa-c7ab-011f-2e46-3701c6f3ef50", "MSPTestPointsPage", "no description available");
            __attrs[6] = new UserLevelValidityAttribute(5, _String_Parameters_LocalUserLevel);
            return __attrs;
        }
    }
}
