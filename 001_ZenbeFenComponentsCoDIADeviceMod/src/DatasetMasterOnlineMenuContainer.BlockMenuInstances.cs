/*
 * Builds, for each of eighteen menu instances of this HART online device model, the array of
 * decorator attributes that describes that menu. Each builder is a static method that allocates a
 * new four-slot array and fills it in the same fixed order: a no-constraints decorator, a constant
 * menu style of noStyle, constant standard access, and a constant value list naming the items-list
 * type for that instance. The builders share no state and can be called in any order. Only the
 * value-list type differs from one builder to the next. A static string key for the local user
 * level parameter sits alongside them.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA.Extension.EDDDataTypes;
    using global::CoDIA.Extension.Frameworks.DataObjects;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Interfaces;
    
    public partial class DatasetMasterOnlineMenuContainer : HARTOnlineDeviceModelBase {
        
        /// <summary>
        /// Returns a new array on every call, so a caller that changes a slot does not affect later
        /// calls. The size of four matches the four assignments below. Adding a fifth decorator
        /// means raising this size too, or the extra assignment throws IndexOutOfRangeException at
        /// run time.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PulseFrequencyState_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            // Slot 0 holds the no-constraints decorator, and every builder in this class keeps the
            // same slot order, so code that reads by index sees the same layout for every menu.
            decoratorAttributes[0] = new NoConstraintsAttribute();
            // Style and access are passed in as fixed enum constants rather than computed, so
            // every menu built here gets noStyle and standard access whatever the device state.
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            // The value list is given as a Type, not an instance: this names the items-list class
            // for the menu and creates nothing of it here.
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(PulseFrequencyState_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// First of three total-inventory-counter builders. The three are identical except for the
        /// items-list type in slot 3, so each counter menu can list its own entries while sharing
        /// style and access.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Second counter instance. Pointing slot 3 at the instance 1 list by mistake would still
        /// compile, but this menu would then show the first counter's items.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_2_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Third counter instance, with the same layout. Its own items-list type in slot 3 is what
        /// tells it apart from instances 1 and 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_3_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Same four decorators, with the value list naming the HART input instance 1 items-list
        /// type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTInput_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTInput_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// First of three HART burst message builders. As with the counters, only the Type in slot
        /// 3 distinguishes the instances.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Second burst message instance. A change to style or access here would not carry over to
        /// instances 1 and 3, because each builder holds its own copy of the pattern.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_2_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Third burst message instance, with slot 3 naming the instance 3 items list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_3_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Builds the current output menu decorators in the shared order, with its own items-list
        /// type in slot 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CurrentOutput_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(CurrentOutput_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Supervision menu decorators; nothing here depends on device values, so the result is the
        /// same on every call.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Supervision_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Supervision_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Standard menu decorators. "Standard" here is part of the menu's name; the
        /// EnumMenuMethodAccess.standard passed in slot 2 is a separate setting.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Standard_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Standard_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Builds the CDI Ethernet menu decorators, with the value list naming its instance 1 items
        /// list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIEthernet_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(CDIEthernet_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// HART output counterpart of the HART input builder, with the same decorators but a
        /// different value-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTOutput_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTOutput_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Device menu decorators; the layout is unchanged from the other builders.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Device_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Device_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Flow menu decorators, with slot 3 naming the flow items-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Flow_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Flow_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// MIDSensor menu decorators. The name is kept as written, and only slot 3 is specific to
        /// it.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDSensor_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(MIDSensor_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Display menu decorators, with the shared style, access and constraint settings.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Display_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Display_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Last builder, for the system unit menu, in the same four-slot order as the rest.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SystemUnit_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.noStyle);
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.standard);
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(SystemUnit_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Parameter path string held once as a static readonly field, so the same
        /// "Parameters.LocalUserLevel" key is used wherever this class refers to it. It is not part
        /// of any decorator array above.
        /// </summary>
        private static readonly string _String_Parameters_LocalUserLevel = "Parameters.LocalUserLevel";
    }
}
