/*
 * Builds, for each of eight menus of an offline HART session, the attribute set that decorates
 * that menu's data object. Every factory method allocates a fresh four-slot array, so each caller
 * gets its own array and editing one does not touch another. The slots follow one fixed layout:
 * index 0 holds no constraints, index 1 the menu style, index 2 the access mode and index 3 the
 * type that lists the menu's items. The methods differ only in that last type, which ties each
 * menu to its own item-list type.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Interfaces;
using CoDIA.Infrastructure;
using CoDIA.Interfaces.Diagnostics;
using CoDIA.Interfaces.Services;
using CoDIA.Interfaces.Services.Protocol;
using CoDIA.Services.DeviceApplicationModules.DataSetValue;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetSessionOfflineMenuContainer : HARTOfflineSessionBase
    {
        /// <summary>
        /// Key text in dotted Parameters.LocalUserLevel form; being static readonly, it is set once
        /// for the type and shared by every instance of the session class.
        /// </summary>
        private static readonly string _String_Parameters_LocalUserLevel = "Parameters.LocalUserLevel";

        
        // Standard_Menu ARR List
        #region Standard_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] Standard_Menu_Instance_1_Attrs()
        {
            // The length 4 must cover the highest index written below; adding a fifth attribute at
            // attrs[4] without raising the length throws IndexOutOfRangeException.
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            // Controlled access is set here for the Standard menu; changing access for this menu
            // alone means editing only this slot.
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // The item-list type is passed with typeof, not as an instance, so the attribute
            // carries a Type and no item objects are created here.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Standard_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End Standard_Menu Attrs Generation
        
        // CDIEthernet_Menu ARR List
        #region CDIEthernet_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] CDIEthernet_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Swapping this type is the one thing that distinguishes the CDIEthernet menu's
            // attributes from the others.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(CDIEthernet_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End CDIEthernet_Menu Attrs Generation
        
        // HARTOutput_Menu ARR List
        #region HARTOutput_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] HARTOutput_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Slot 3 links this menu to the HARTOutput item-list type.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(HARTOutput_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End HARTOutput_Menu Attrs Generation
        
        // Device_Menu ARR List
        #region Device_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] Device_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Slot 3 links this menu to the Device item-list type.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Device_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End Device_Menu Attrs Generation
        
        // Flow_Menu ARR List
        #region Flow_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] Flow_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Slot 3 links this menu to the Flow item-list type.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Flow_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End Flow_Menu Attrs Generation
        
        // MIDSensor_Menu ARR List
        #region MIDSensor_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] MIDSensor_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Slot 3 links this menu to the MIDSensor item-list type.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(MIDSensor_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End MIDSensor_Menu Attrs Generation
        
        // Display_Menu ARR List
        #region Display_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] Display_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Slot 3 links this menu to the Display item-list type.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Display_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End Display_Menu Attrs Generation
        
        // SystemUnit_Menu ARR List
        #region SystemUnit_Menu Attrs Generation

        private static DataObjectDecoratorAttributeBase[] SystemUnit_Menu_Instance_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];
            attrs[0] = new NoConstraintsAttribute();
            attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuStyleMenu);	// .Style
            attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MenuAccessControlled);	// .MenuAccess
            // Slot 3 links this menu to the SystemUnit item-list type; a wrong type here would
            // attach another menu's items to this one.
            attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(SystemUnit_Menu_Instance_1_MenuItemsList)); // MenuItems List
            
            return attrs;
        }
        #endregion // End SystemUnit_Menu Attrs Generation
        
    }
} // End Namespace
