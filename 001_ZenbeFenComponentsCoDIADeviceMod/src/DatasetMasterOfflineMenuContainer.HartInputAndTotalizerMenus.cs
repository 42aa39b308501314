/*
 * Builds the decorator attribute arrays that describe the offline menus of this HART device model
 * container, with one static factory method per menu. Each array holds an EDD menu constraint, a
 * dialog or display style, unrestricted-read access, the nested type that lists the menu's items,
 * a label from the DeviceModelResources set, and a user-level validity check against the parameter
 * named by _String_Parameters_LocalUserLevel. Every call allocates a new array, so callers share
 * no attribute instances; the only shared value is that static parameter name. Two menus take a
 * dynamic item list bound through a DependencyAttribute to Parameters.MDI_ModuleAvailable_4, and
 * two are marked not printable with level 4 instead of 1.
 */
using System;


using CoDIA.Extension.Interfaces;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.Annotations;
using CoDIA.BasicDataTypes;
using CoDIA.Extension.Frameworks.DataObjects;

using CoDIA.Extension.Frameworks.DataObjects.DataObjectBase;
using CoDIA.Extension.Frameworks.DataObjects.Collections;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.BinaryData;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.InterDataObjectRelations;
using CoDIA.Extension.Frameworks.DataObjects.InterDataObjectRelations.Dualities;
using CoDIA.Extension.Frameworks.DataObjects.DataInterfaces;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;

using CoDIA.Extension.Frameworks.EDDDataObjects;  
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;  
using CoDIA.Extension.Frameworks.EDDDataObjects.DataInterfaces.References;  
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Attributes;  
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;  
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.References;  
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.RulesAndDependencies; 
using CoDIA.Extension.Frameworks.EDDDataObjects.Variables; 

using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;

using CoDIA.Extension.DataTypes;

    
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {
        /// <summary>
        /// Attributes for the display dialog menu. It is one of the two menus in this set whose
        /// item list is dynamic rather than constant. The DependencyAttribute ties the
        /// Offline_Display_..._MenuItemsList_GlobalDep type to the parameter path
        /// Parameters.MDI_ModuleAvailable_4, so that parameter is part of how this menu's contents
        /// are set up.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Display_1153713834_1654082446_1_Attrs()
        {
            // The two single-element Boolean arrays go with the dynamic list type. Their length
            // differs from the display setup menu, which passes two entries in each. The label
            // reuses the key DisplayX, which the display setup menu also uses, though each has its
            // own identifier string. Validity is checked at level 1 against the local user level
            // parameter.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new DynamicEDDMenuValueListAttribute(typeof(Offline_Display_1153713834_1654082446_1_MenuItemsList), new System.Boolean[] { false }, new System.Boolean[] { false }), new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Offline_Display_1153713834_1654082446_1_MenuItemsList_GlobalDep), "Parameters.MDI_ModuleAvailable_4"),
new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "db13eca3-d6ba-2130-3d63-2d183362339a", "Display", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the message numbers menu. It is shown in display style and uses a
        /// constant item list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_MessageNumbers_1157377631_324958438_1_Attrs()
        {
            // NotPrintableAttribute sits only here and in the amplifier settings menu. Both of
            // those menus also use level 4 rather than the level 1 that every other menu in this
            // set uses, so copying either array as a template changes both print behaviour and
            // required user level.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new NotPrintableAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_MessageNumbers_1157377631_324958438_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "MessageNumbers", "1535a7e5-e1f4-c5e5-d9f7-916da2a989c3", "Message numbers", "no description available"), new UserLevelValidityAttribute(4, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert process-values page, built as a display-style menu with a
        /// constant item list and the ProcessVariables label at user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ProcessValuesExpertPage_1183723861_1404910661_1_Attrs()
        {
            // The label attribute takes the resource set name, the resource key, an identifier
            // string, the literal text "Process variables" and the description text, in that
            // order. The same argument order is used by every factory here.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_ProcessValuesExpertPage_1183723861_1404910661_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "51653c17-3b29-e71f-e43b-02f70f4682fd", "Process variables", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the HART input menu, which is shown as a dialog. Its item list type is
        /// separate from the nested Configuration and Input menus. Those two menus carry 1187103560
        /// as the second number in their names, which matches the first number in this menu's name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInput_1187103560_1342548974_1_Attrs()
        {
            // A ConstantEDDMenuValueListAttribute takes only the item list type, unlike the
            // dynamic variant, which also needs two Boolean arrays.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInput_1187103560_1342548974_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "bddae8d9-cfcc-90a9-abbe-2d200e19076d", "HART input", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the output 1 page, in display style, labelled from the key OutputX_1 at
        /// user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Output1Page_1192274389_359665482_1_Attrs()
        {
            // Apart from the list type and label, the array matches the other level 1
            // display-style menus, such as the process-values page. A change to shared behaviour
            // therefore has to be repeated in each factory.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_Output1Page_1192274389_359665482_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "OutputX_1", "daa9e6e6-fe08-c08b-999b-2f253e38276c", "Output 1", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the display setup dialog, the second menu with a dynamic item list. It
        /// depends on the same parameter path, Parameters.MDI_ModuleAvailable_4, as the display
        /// dialog menu, through its own ..._GlobalDep type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DisplaySetup_1202910706_1645818079_1_Attrs()
        {
            // Both Boolean arrays here have two elements, where the display dialog menu passes
            // one. When items are added to or removed from the dynamic list type, these arrays are
            // the values to check alongside it. The label key DisplayX is the same one the display
            // dialog uses.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new DynamicEDDMenuValueListAttribute(typeof(Offline_DisplaySetup_1202910706_1645818079_1_MenuItemsList), new System.Boolean[] { false, false }, new System.Boolean[] { false, false }), new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Offline_DisplaySetup_1202910706_1645818079_1_MenuItemsList_GlobalDep), "Parameters.MDI_ModuleAvailable_4"),
new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "9fdbd3ba-0516-cdcb-97e0-851935342761", "Display", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the configuration dialog under the HART input menu, labelled from the
        /// generic key Configuration.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputConfiguration_1209813798_1187103560_1_Attrs()
        {
            // The same key could serve other menus, so the list type, not the label, is what
            // identifies this menu's contents.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInputConfiguration_1209813798_1187103560_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "Configuration", "4a622f2c-1535-0100-113c-a48a9599abeb", "Configuration", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert electrode cleaning circuit page, in display style with a
        /// constant item list at user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "65a6987a-8b79-987e-88db-b1835d67633b", "Electrode cleaning circuit", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the input dialog under the HART input menu. Its label key is InputX,
        /// which is distinct from HARTInputX used by the parent menu.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTInputInput_1231377116_1187103560_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInputInput_1231377116_1187103560_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "InputX", "a8ceccb5-cfe4-cbe5-ee05-82190d19043e", "Input", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert additional settings page. Its name carries 1292735780 as the
        /// second number, which matches the first number of the pulse/frequency/switch output
        /// factory below.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_AdditionalPFSPageExpert_1289188113_1292735780_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_AdditionalPFSPageExpert_1289188113_1292735780_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "AdditionalSettings", "4776630d-3525-c6f6-db2d-0cf2d63a0176", "Additional settings", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert dialog of pulse/frequency/switch output 1, labelled from the
        /// key PulseFrequencySwitchOutput_1 at user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_PulseFreqStatOutExpert_1292735780_1527585532_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_PulseFreqStatOutExpert_1292735780_1527585532_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "9daf739e-82bf-6d71-293f-1aba5826416c", "Pulse/frequency/switch output 1", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the totalizer page, in display style, labelled from the key TotalizerX.
        /// The two expert totalizer dialogs further down use the separate keys TotalizerX_1 and
        /// TotalizerX_2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalizerPage_1307359205_1656662337_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalizerPage_1307359205_1656662337_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "a3d6bde2-cbfd-c8c6-d0cb-a98eab921663", "Totalizer", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert output values dialog, with a constant item list and the
        /// OutputValue label key at user level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_OutputValuesExpert_1330342154_470353988_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_OutputValuesExpert_1330342154_470353988_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "OutputValue", "18281db0-d5ca-98a4-cc17-d2d1f2d779d2", "Output values", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the communication dialog. Its name carries 1342548974 as the second
        /// number, which also appears as the second number in the HART input factory's name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Communication_1342548974_2144664700_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_Communication_1342548974_2144664700_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "Communication", "1bc2b4d1-de06-c9db-d9d1-937a98a78bdd", "Communication", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the amplifier settings page. Like the message numbers menu, it is in
        /// display style, not printable and valid from user level 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_AmpSettingsPage_1366316138_96644608_1_Attrs()
        {
            // NotPrintableAttribute is placed right after the menu constraint, in the same
            // position as in the message numbers array, ahead of the style attribute.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new NotPrintableAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDisplay), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_AmpSettingsPage_1366316138_96644608_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "Settings", "b1cdc2de-e106-b1d5-d505-bf8d3736065e", "Settings", "no description available"), new UserLevelValidityAttribute(4, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert dialog of totalizer 1. It shares its base name with the
        /// totalizer 2 factory, and the trailing _1 selects both its own item list type and its
        /// label key TotalizerX_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpert_1403155563_882533553_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpert_1403155563_882533553_1_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "f4647750-6982-2525-1c19-f5fbd5ad7ad6", "Totalizer 1", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }
        /// <summary>
        /// Attributes for the expert dialog of totalizer 2. It differs from the totalizer 1 factory
        /// only in the _2 suffix on the list type, the label key TotalizerX_2, its identifier
        /// string and the text "Totalizer 2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpert_1403155563_882533553_2_Attrs()
        {
            // Style, access and user level 1 are the same as for totalizer 1, so both totalizer
            // dialogs carry the same access rules. A change to one normally needs to be made in
            // the other as well.
            return new DataObjectDecoratorAttributeBase[] { new EDDMenuConstraintAttribute(), new ConstantEDDMenuStyleAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuStyle.EDDMenuDialog), new ConstantEDDMenuAccessAttribute(global::CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.EDDMenuUnrestrictedRead), new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpert_1403155563_882533553_2_MenuItemsList)),
new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "f4647750-6982-2525-1c19-f5fbd6ad7ad6", "Totalizer 2", "no description available"), new UserLevelValidityAttribute(1, DatasetMasterOfflineMenuContainer._String_Parameters_LocalUserLevel)
                };
        }

    }
}
