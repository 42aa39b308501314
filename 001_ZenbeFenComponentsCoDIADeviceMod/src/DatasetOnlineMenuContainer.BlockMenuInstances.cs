#pragma warning disable 1591

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using System;
	using System.Runtime.CompilerServices;
	using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
	using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
	using global::CoDIA.Extension.EDDDataTypes;
	using global::CoDIA.Extension.Interfaces;
	using global::CoDIA.Extension.DataTypes.Enumerations;
	using global::CoDIA.Extension.DataTypes.StaticStructures;
	using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
	using global::CoDIA.Extension.DataTypes.VariableValues;
	using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.CDI;
	using global::CoDIA.Extension.DataTypes.CDI.Enumerations;
	using global::CoDIA.Extension.DataTypes.CDI.StaticStructures;

    /// <summary>
    /// Definition for DatasetOnlineMenuContainer
    /// </summary>
	public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
	{
        /// <summary>
        /// Returns a new four-element array on each call. Slot 0 holds the no-constraints marker,
        /// slot 1 the menu style, slot 2 the access setting and slot 3 the items-list type. Every
        /// other builder below keeps these same positions.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] PulseFrequencyState_Menu_Instance_1_Attrs() {
            // The length must equal the highest index written below plus one. Adding a fifth
            // attribute needs both a larger size here and a new assignment; writing slot 4 into
            // this array would throw IndexOutOfRangeException.
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            // Slot 0 is filled first, but the order of assignments does not matter because each
            // one writes its own index.
            decoratorAttributes[0] = new NoConstraintsAttribute();
            // The style is a raw integer cast to EnumMenuStyle. The cast does not check that 5 is
            // a defined member, so editing this number can silently produce an undefined enum
            // value instead of an error.
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            // The access setting is the integer 0 cast to EnumMenuMethodAccess. Zero is the
            // default of any enum, so this equals default(EnumMenuMethodAccess), whichever member
            // that is.
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            // The attribute gets a Type, not an instance of the list. If the named items-list
            // class is renamed or removed, this line stops compiling rather than failing at run
            // time.
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(PulseFrequencyState_Menu_Instance_1_MenuItemsList));
            // The caller owns the returned array, so changing one of its elements affects no later
            // call.
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Same layout as the builder above, with the first of three counter menus bound to its own
        /// items-list type. The three counter menus can therefore list different entries while
        /// sharing style and access.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Second counter menu. It differs from the first only in the items-list type passed to
        /// slot 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_2_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Third counter menu. A fourth one would need its own builder and its own items-list type
        /// in the same pattern.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_3_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Input menu builder. Style 5 and access 0 are the same as in every other builder in this
        /// class.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTInput_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTInput_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// First of three burst message menus. Each numbered builder is tied one-to-one to the
        /// items-list type with the matching number.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Second burst message menu. Swapping the list type here for another instance's type would
        /// make two menus show the same items.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_2_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_2_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Third burst message menu. It follows the same four-slot order as the first two.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_3_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_3_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Current output menu builder. Only slot 3 distinguishes it from the others.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CurrentOutput_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(CurrentOutput_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Supervision menu builder. The no-constraints marker in slot 0 is the same as for every
        /// other menu here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Supervision_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Supervision_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Standard menu builder. Its item list is the Standard_Menu_Instance_1_MenuItemsList type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Standard_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Standard_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Ethernet menu builder. It uses the same fixed style and access values as the HART menus
        /// above, so protocol does not change these settings.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIEthernet_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(CDIEthernet_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }

        /// <summary>
        /// Output menu builder. It mirrors the input menu builder, with its own items-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HARTOutput_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTOutput_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Device menu builder. Every call returns a separate array, so two callers never share
        /// one.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Device_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Device_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Flow menu builder. Changing its style or access in one slot here would set it apart from
        /// all other menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Flow_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Flow_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Sensor menu builder, tied to MIDSensor_Menu_Instance_1_MenuItemsList.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDSensor_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(MIDSensor_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Display menu builder. It keeps the same slot positions as every builder above.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Display_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Display_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// System unit menu builder, the last of the eighteen. Its array is laid out exactly like
        /// the first.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] SystemUnit_Menu_Instance_1_Attrs() {
            DataObjectDecoratorAttributeBase[] decoratorAttributes = new DataObjectDecoratorAttributeBase[4];
            decoratorAttributes[0] = new NoConstraintsAttribute();
            decoratorAttributes[1] = new ConstantEDDMenuStyleAttribute((EnumMenuStyle)(5));
            decoratorAttributes[2] = new ConstantEDDMenuAccessAttribute((EnumMenuMethodAccess)(0));
            decoratorAttributes[3] = new ConstantEDDMenuValueListAttribute(typeof(SystemUnit_Menu_Instance_1_MenuItemsList));
            return decoratorAttributes;
        }
        
        /// <summary>
        /// Holds the dotted text "Parameters.LocalUserLevel" as a static readonly field, so one
        /// string instance serves every object of this class. Unlike a const, its value is read at
        /// run time rather than copied into the code that uses it.
        /// </summary>
        private static readonly String _String_Parameters_LocalUserLevel = "Parameters.LocalUserLevel";
	}
}

#pragma warning restore 1591
