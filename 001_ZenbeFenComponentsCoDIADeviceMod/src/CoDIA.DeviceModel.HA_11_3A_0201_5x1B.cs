/*
 * Builds, in one static method per menu, the attribute arrays that describe a HART device model's
 * offline menus. Each array marks the entry as an EDD menu, sets its style and offline access,
 * names the type that lists its items, and gives its label and, for all but one menu, a user-level
 * entry. Every method allocates and fills a new array on each call and returns it; the only value
 * they share is the static _String_Parameters_LocalUserLevel passed to the user-level entries. The
 * methods never call each other, and each names its own item list type, whose name repeats the
 * method's name with _MenuItemsList in place of _Attrs. Every method fills the slots in the same
 * order: constraint, style, access, item list, label, then user level, with a dependency entry
 * added before the label only where the item list is dynamic.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.EDDDataTypes;
    
    
    public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {
        
        /// <summary>
        /// Attributes for the offline "Input" page: a Page-style menu with a constant item list
        /// type, a label and a user-level value of 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputInputPage_1690006560_1231377116_1_Attrs()
        {
            // The array length must equal the number of slots filled below: adding an attribute
            // without enlarging the array throws IndexOutOfRangeException, and enlarging it
            // without filling the new slot leaves a null element in the returned array.
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            // Slot 0 is the parameterless EDD menu constraint, the same in every method here.
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            // Every method here passes EnumMenuMethodAccess.Offline in slot 2, matching the
            // Offline_ prefix of each method name.
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            // The item list is given as a Type object rather than an instance; the type named here
            // must exist with exactly this name for the file to compile.
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInputInputPage_1690006560_1231377116_1_MenuItemsList));
            // Arguments in order: the resource set name, the resource key, an identifier string,
            // the English text, and the description text.
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "InputX", "a8cac9bc-a7cc-8eab-d8ca-c8bfafb55c40", "Input", "no description available");
            // The first argument is this menu's level, and the second is the static value that
            // every method here passes; most menus use 1, heartbeat base settings uses 2, and the
            // sensor electronic module page uses 3.
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Device information page 1 follows the same six-slot Page pattern as the Input page and
        /// differs from it only in item list type and label, whose description is "Tooling Page
        /// #36.1" rather than "no description available".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DeviceInfoPage1_1692626498_1961183064_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfoPage1_1692626498_1961183064_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX_1", "17132122-344c-0125-40fc-bb7a7baa7fc8", "Device information 1", "Tooling Page #36.1");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// The extended order code record is the only Group-style menu here and the only method
        /// with five attributes, because it carries no UserLevelValidityAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_Attrs()
        {
            // The length is 5 because there is no user-level slot; adding one in the six-slot
            // pattern also means growing this array to 6.
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[5];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Group);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_MenuItemsList));
            // The text contains "@1" and the description reads "Record"; both are passed as string
            // literals, like every other label here.
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "ExtendedOrderCodeX", "c5ddeefd-bf08-8faa-a698-c5d0b6c97d73", "Extended order code @1", "Record");
            return attributes;
        }
        
        /// <summary>
        /// Empty pipe detection page, with the same six-slot Page pattern and user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetectionSelection_1706249590_563428578_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EmptyPipeDetectionSelection_1706249590_563428578_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "EmptyPipeDetection", "85aae150-4f7a-1104-0f3e-daeb1cedf257", "Empty pipe detection", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Process parameters page, with the same six-slot Page pattern and user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessParametersPage_1708772557_1142674156_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessParametersPage_1708772557_1142674156_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "ProcessParameters", "3f4116f6-2d37-f207-1040-07351ad2b8f2", "Process parameters", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Current output 1 is the only menu here with a dynamic item list and a dependency entry,
        /// so it has seven slots: the dependency sits at slot 4, which moves the label to 5 and the
        /// user level to 6.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutputSelection_1722825862_1121424190_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            // Unlike the constant form, the dynamic list takes two extra arguments, here two
            // one-element bool arrays whose single element is false by default.
            attributes[3] = new DynamicEDDMenuValueListAttribute(typeof(Offline_CurrentOutputSelection_1722825862_1121424190_1_MenuItemsList), new bool[1], new bool[1]);
            // This is the only place here that ties a menu to the path
            // "Parameters.CurrentOutput_ActInstance"; the compiler does not check the string, so
            // it must be kept in step with that parameter's path by hand.
            attributes[4] = new DependencyAttribute(typeof(Offline_CurrentOutputSelection_1722825862_1121424190_1_MenuItemsList_GlobalDep), new string[] { "Parameters.CurrentOutput_ActInstance" });
            attributes[5] = new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1", "5662102c-1d44-0b17-023c-f6d12beacf0c", "Current output 1", "no description available");
            attributes[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// System units page, with the same six-slot Page pattern and user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_SystemUnitsExpertPage_1728118317_1012299316_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SystemUnitsExpertPage_1728118317_1012299316_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "391d151a-3747-deb1-a8c7-a1c6b0ddcd04", "System units", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// The resource key "ProcessVariables" differs from the ProcessValues wording in the method
        /// name, so search by the key, not by the method name, when tracing this label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessValuesPage_1752801226_1135896965_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessValuesPage_1752801226_1135896965_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "11471a0a-2f45-ec46-a505-cfb8caa386b3", "Process variables", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// First of three burst configuration menus: the methods ending _1, _2 and _3 differ only
        /// in item list type, resource key, identifier string and numbered text, and share every
        /// other slot.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigX_1762106666_2118029393_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfigX_1762106666_2118029393_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "1635432b-0544-2418-526a-f5bb4a8272a5", "Burst configuration 1", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Burst configuration 2 matches the _1 method except for its own list type, key,
        /// identifier string and text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigX_1762106666_2118029393_2_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfigX_1762106666_2118029393_2_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_2", "1635432b-0544-2418-526a-f6bb4a8272a5", "Burst configuration 2", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Burst configuration 3 matches the _1 and _2 methods except for its own list type, key,
        /// identifier string and text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigX_1762106666_2118029393_3_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTBurstConfigX_1762106666_2118029393_3_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_3", "1635432b-0544-2418-526a-f7bb4a8272a5", "Burst configuration 3", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// The method name refers to event class configuration and the key is "EventLevel", while
        /// the English text is "Diagnostic behavior"; match this label by its key.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_EventClassConfiguration_1767103922_414131171_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EventClassConfiguration_1767103922_414131171_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "EventLevel", "28782e1e-420a-f9a1-9ccb-978bdb9bd708", "Diagnostic behavior", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Heartbeat base settings menu, in Menu style; it is the only menu here with user level 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "HeartbeatBaseSettings", "82c3c1ba-b5ea-22fb-eb44-e8f10efbdf42", "Heartbeat base settings", "no description available");
            // Apart from the page with level 3, this 2 is the only departure from the level 1 used
            // in this slot by the other menus.
            attributes[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Administration page, with the same six-slot Page pattern and user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_AdministrationPage_1804139763_121608337_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_AdministrationPage_1804139763_121608337_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "Administration", "14343a25-2b43-8dce-b4e5-c7b1cbc58cd9", "Administration", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Sensor menu, with Menu style rather than Page and user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Sensors_1828870972_2144664700_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Sensors_1828870972_2144664700_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "Sensor", "e710efb5-5861-2136-3b65-3023295d4599", "Sensor", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// The HART input selection page uses the key "HARTInputX", which is distinct from the
        /// "InputX" key of the Input page, although both texts mention input.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputSelectionPage_1847504969_1004902476_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInputSelectionPage_1847504969_1004902476_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "2f423626-203b-ea95-9ad9-998da27a75c7", "HART input", "no description available");
            attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return attributes;
        }
        
        /// <summary>
        /// Sensor electronic module page; the method name says ISMInfo while the key is
        /// "SensorElectronicModule", so search by the key when tracing this label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ISMInfoPage_1858459153_978562732_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
            attributes[0] = new EDDMenuConstraintAttribute();
            attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
            attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Offline);
            attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ISMInfoPage_1858459153_978562732_1_MenuItemsList));
            attributes[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorElectronicModule", "30394645-776e-247e-a8ce-91938b8369ce", "Sensor electronic module", "no description available");
            // 3 is the highest user-level argument among these methods; the others pass 1 or 2.
            attributes[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
            return attributes;
        }
    }
}
