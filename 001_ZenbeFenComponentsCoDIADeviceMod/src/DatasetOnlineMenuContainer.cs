#pragma warning disable

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using CoDIA.Basic.DataTypes;
    using CoDIA.Extension.Frameworks.DataObjects.Framework;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.IdentityObjects;
    using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using CoDIA.Extension.Frameworks.EDDDataObjects;
    using CoDIA.Extension.DataTypes;
    using CoDIA.Extension.EDDDataTypes;
    using CoDIA.Extension.Interfaces.DataObjects.Framework;
    
    
    public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
    {
        /// <summary>
        /// The OK image gets only two decorators: a constant image path and no dependency
        /// attribute, so unlike the category images below it names no diagnostic parameters at all.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] FMCS_Ok_DiagnosticImage_Attrs()
        {
            // The array length must equal the number of slots filled below; adding a decorator
            // without growing the array throws IndexOutOfRangeException, and growing it without
            // filling the new slot leaves a null entry in the returned array. The same rule holds
            // for every method in this file.
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[2];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            // Takes a resource set name and an image file name, the same two-string shape used by
            // every image path attribute in this file.
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDImagePathAttribute("ImageResources", "ok.gif");
            return ret;
        }
        
        /// <summary>
        /// The failure image pairs a dynamic image path with a dependency attribute, giving three
        /// slots; the four other category images that follow use exactly this layout and differ
        /// only in file name and dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] FMCS_Failure_DiagnosticImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            // Dynamic rather than constant path, which is what separates the category images from
            // the OK image and the status header.
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_failure.gif");
            // The dependency is built from a type and an array of path strings; each path starts
            // with "$.Parameters." and names one diagnostic item event category parameter, items 1
            // to 5, each with the suffix _1. The same five paths recur in all five category
            // images, so adding or renaming a diagnostic item means editing all five lists alike.
            ret[2] = new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Failure_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return ret;
        }
        
        /// <summary>
        /// Maintenance image: same three-slot layout as the failure image, with its own file name
        /// and FMCS_Maintenance_DiagnosticImage_DiagnosisDep as the dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] FMCS_Maintenance_DiagnosticImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_maintenance_gray.gif");
            // Same five parameter paths as the failure image; only the dependency type differs.
            ret[2] = new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Maintenance_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return ret;
        }
        
        /// <summary>
        /// Function-check image: same layout again, with FMCS_Check_DiagnosticImage_DiagnosisDep as
        /// the dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] FMCS_Check_DiagnosticImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_check.gif");
            // Same five parameter paths; keep the order in step with the other category images
            // when editing.
            ret[2] = new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Check_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return ret;
        }
        
        /// <summary>
        /// Out-of-specification image: same three-slot layout, with
        /// FMCS_Out_Of_Specification_DiagnosticImage_DiagnosisDep as the dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] FMCS_Out_Of_Specification_DiagnosticImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_outofspec.gif");
            // Same five parameter paths as the other category images.
            ret[2] = new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_Out_Of_Specification_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return ret;
        }
        
        /// <summary>
        /// Not-categorized image: the fifth category image, same layout, with
        /// FMCS_NotCategorized_DiagnosticImage_DiagnosisDep as the dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] FMCS_NotCategorized_DiagnosticImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDImagePathAttribute("ImageResources", "FMCS_notcategorized.gif");
            // Uses the same five event-category parameters as the other category images.
            ret[2] = new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FMCS_NotCategorized_DiagnosticImage_DiagnosisDep), new string[] {
                        "$.Parameters.SPV_DiagItem1EventCategory_1",
                        "$.Parameters.SPV_DiagItem2EventCategory_1",
                        "$.Parameters.SPV_DiagItem3EventCategory_1",
                        "$.Parameters.SPV_DiagItem4EventCategory_1",
                        "$.Parameters.SPV_DiagItem5EventCategory_1"});
            return ret;
        }
        
        /// <summary>
        /// Status header image: three slots, with a non-printable marker placed between the
        /// no-constraints attribute and a constant image path, and no dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NE107_header_DiagnosticImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            // Only this header image and the test-points page further down carry
            // NotPrintableAttribute in this file.
            ret[1] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDImagePathAttribute("ImageResources", "statussignal.gif");
            return ret;
        }
        
        /// <summary>
        /// Failure category page: a menu entry rather than an image, so it uses the EDD menu
        /// constraint and adds style, access, item list and label, five slots in all.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_Failure_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            // Menu entries use EDDMenuConstraintAttribute where the image entries above use
            // NoConstraintsAttribute.
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            // A raw integer cast; a C# cast to an enum accepts any int, so this line compiles
            // whatever value is written. The five category pages and the OK page all pass 3 here.
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(3));
            // Access value 0 is shared by every menu that sets an access attribute in this file.
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            // The item list is given as a type, not an instance; each category page names its own
            // list type.
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_Failure_MenuItemsList));
            // Label arguments: resource set, resource key, an identifier string and two texts;
            // every label in this file has its own identifier string, so a copied label must get a
            // fresh one rather than reuse this one.
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Failure", "bbeef796-a08f-3b43-6d94-78684e565194", "Failure (F)", "Failure");
            return ret;
        }
        
        /// <summary>
        /// Maintenance category page: identical layout to the failure page, with its own item list
        /// type and label key MaintenanceRequired.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_Maintenance_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(3));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_Maintenance_MenuItemsList));
            // The key MaintenanceRequired selects this page's text from the resource set; the
            // identifier string is unique to this label.
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MaintenanceRequired", "0a3b36fe-03f2-abc3-edfb-ea9ed7cfecea", "Maintenance required (M)", "Failure");
            return ret;
        }
        
        /// <summary>
        /// Function-check category page: same five slots, with its own item list type and label key
        /// FunctionCheck.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_Check_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(3));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_Check_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FunctionCheck", "c2f2daf8-06d9-9161-6d83-4f6b5562798f", "Function check (C)", "Failure");
            return ret;
        }
        
        /// <summary>
        /// Out-of-specification category page: same five slots, with its own item list type and
        /// label key EventOutOfSpecification.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_OutOfSpec_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(3));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_OutOfSpec_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "EventOutOfSpecification", "2c415a57-514e-103f-4c3d-26084e283a76", "Out of specification (S)", "Failure");
            return ret;
        }
        
        /// <summary>
        /// Not-categorized category page: same five slots, with its own item list type and label
        /// key NotCategorized.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageContent_NotCategorized_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(3));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageContent_NotCategorized_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "NotCategorized", "1af4e8d9-fbde-7cc3-f2d7-d5ede3d9ddf7", "Not categorized ", "Failure");
            return ret;
        }
        
        /// <summary>
        /// OK page: same five-slot menu layout and style value as the category pages, with label
        /// key OK_UpperCase.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Root_DiagnosticPageOk_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(3));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_DiagnosticPageOk_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "OK_UpperCase", "a3e6fbfa-0fdc-90dd-ce8b-686151504e62", "OK", "Failure");
            return ret;
        }
        
        /// <summary>
        /// Identification area menu: only a no-constraints attribute and an item list; it sets no
        /// style, access or label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] OnlineIdentificationAreaMenu_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[2];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(OnlineIdentificationAreaMenuItemsList));
            return ret;
        }
        
        /// <summary>
        /// Identification area parameters: item list plus a style, three slots.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] OnlineIdentificationAreaParameters_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(OnlineIdentificationAreaParameterItemsList));
            // The style is given here as a string name rather than an integer cast; the left and
            // right image menus use the same string overload with their own names.
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_PARAMETERS");
            return ret;
        }
        
        /// <summary>
        /// Left image of the identification area: same three-slot shape as the parameters menu,
        /// with its own item list type and style name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageLeft_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageLeftItemsList));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_LEFT_IMAGE");
            return ret;
        }
        
        /// <summary>
        /// Right image of the identification area: mirror of the left-image method, differing only
        /// in item list type and style name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] IdentificationAreaMenuImageRight_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[3];
            ret[0] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NoConstraintsAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(IdentificationAreaMenuImageRightItemsList));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute("IDENTIFICATION_AREA_RIGHT_IMAGE");
            return ret;
        }
        
        /// <summary>
        /// Root page with device image: a five-slot menu with style value 2 and item list type
        /// Root_PageWithImage_MenuItemsList, whose name does not follow the method name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] RootPageWithDeviceImage_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[5];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(2));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Root_PageWithImage_MenuItemsList));
            // Same resource key and texts as the online device menu label, but a different
            // identifier string; changing the key here changes neither label's identifier.
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Promag100_Online", "e7222e2b-2f2c-d312-0f41-e1f9c6c561be", "Promag 100", "Online menu");
            return ret;
        }
        
        /// <summary>
        /// Online device menu: six slots, with style value 5, and the value list placed before the
        /// access attribute, unlike the other menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] OnlineDeviceMenu_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[6];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(5));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(RootOnlineMenuItemsList));
            // No other method in this file adds ConstantEDDMenuEntryRootAttribute; it carries no
            // arguments.
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuEntryRootAttribute();
            ret[4] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[5] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Promag100_Online", "e7222e2b-2f2c-d312-0f41-defdcdd561be", "Promag 100", "Online menu");
            return ret;
        }
        
        /// <summary>
        /// First of four online pages that add a user-level validity attribute as a sixth slot to
        /// the usual five-slot menu layout with style value 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MainElectronicTempPage_19910118_1377815273_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[6];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(2));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_MainElectronicTempPage_19910118_1377815273_1_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MainElectronicTemperature", "839590b0-463a-f5f3-fb0b-350b2ff84939", "Main electronic temperature", "no description available");
            // The field _String_Parameters_LocalUserLevel is evaluated at each call, so the
            // attribute receives whatever that field holds when the array is built; this page and
            // the next two pass 1 as the first argument.
            ret[5] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        /// <summary>
        /// User-specific units page: same six-slot layout and same validity arguments as the
        /// temperature page, with its own item list type and label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ArbitraryUnitsPage_23068010_358753815_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[6];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(2));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_ArbitraryUnitsPage_23068010_358753815_1_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UserSpecificUnits", "1f23f33e-3578-2bc7-c2e3-c9c88f8aaacc", "User-specific units", "no description available");
            // Same level 1 and same field as the temperature page.
            ret[5] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        /// <summary>
        /// Display page: same six-slot layout, with its own item list type and label key DisplayX.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_DisplayPage_35783678_1153713834_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[6];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(2));
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_DisplayPage_35783678_1153713834_1_MenuItemsList));
            ret[4] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DisplayX", "a2ddeb06-f8c2-9991-2f44-393d361d2ca6", "Display", "no description available");
            // Same level 1 and same field as the two previous pages.
            ret[5] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return ret;
        }
        
        /// <summary>
        /// Test-points page: seven slots, because a non-printable marker sits at index 1 and shifts
        /// every later decorator one place along.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MSPTestPointsPage_37763752_235662438_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] ret = new DataObjectDecoratorAttributeBase[7];
            ret[0] = new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute();
            ret[1] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            ret[2] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuStyle)(2));
            ret[3] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute((CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess)(0));
            ret[4] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_MSPTestPointsPage_37763752_235662438_1_MenuItemsList));
            ret[5] = new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_MSPTestPointsPage", "719663aa-c7ab-011f-2e46-3701c6f3ef50", "MSPTestPointsPage", "no description available");
            // Passes 5 where the other three user-level pages pass 1, with the same field as the
            // second argument.
            ret[6] = new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(5, _String_Parameters_LocalUserLevel);
            return ret;
        }
    }
}
#pragma warning restore
