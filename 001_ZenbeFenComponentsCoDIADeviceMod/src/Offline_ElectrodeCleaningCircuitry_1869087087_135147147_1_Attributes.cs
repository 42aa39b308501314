/*
 * Builds the fixed decorator attribute arrays that describe the offline menus of this HART offline
 * session class, one private static method per menu. Each method allocates and returns a new
 * array, so every call yields fresh attribute instances. Most arrays follow one order: a menu
 * constraint marker, a display style, read-value access, the type that lists the menu's items, a
 * label from the "DeviceModelResources" set, and a user-level check that reads the class-level
 * _String_Parameters_LocalUserLevel value. The menus differ only in style, item-list type, label
 * arguments, user-level number and two optional entries, as noted at each method.
 */
using System.CodeDom.Compiler;
using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.Session;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Menus.DataObjects;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Utility;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class 
        DatasetSessionOfflineMenuContainer : global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.HARTOfflineSessionBase
    {
        /// <summary>
        /// Attributes for the electrode cleaning circuit menu, shown as a vertical list, with 1 as
        /// the first user-level argument, the value most menus here use.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_Attrs()
        {
            // Six entries. The item-list type named in the value-list entry carries the same name
            // stem as this method, which is how the menu is tied to its items. The label's
            // description is the literal "no description available" rather than null, so anything
            // reading it gets non-empty text.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "ElectrodeCleaningCircuit", 
                   "9bb1c8be-bbe0-5c6d-0e0f-08e8d501f46a",
                  "Electrode cleaning circuit", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the second output-values expert page. The label key "OutputX_2" and text
        /// "Output 2" are also used by the Output2Page method below, but the identifier string
        /// differs, so the two menus share a caption while staying separate entries.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_OutputValuesExpertPage2_1898716992_1330342154_1_Attrs()
        {
            // Six entries, in the same order as the electrode cleaning menu. Only the item-list
            // type and the label arguments differ.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_OutputValuesExpertPage2_1898716992_1330342154_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "OutputX_2", 
                   "55225723-2825-c278-b1d3-8f96b1b39f17",
                  "Output 2", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the coating test points page, the only menu in this file with a
        /// NotPrintableAttribute and the one with the highest first user-level argument, 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_CoatingTestPointsPage_1903038356_235662438_1_Attrs()
        {
            // Seven entries: NotPrintableAttribute sits second, right after the constraint marker,
            // and pushes the style, access, value-list, label and user-level entries one slot
            // later than in the six-entry arrays. The label key uses the UniversalFiller_ prefix,
            // and its text is the bare page name.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                NotPrintableAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_CoatingTestPointsPage_1903038356_235662438_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "UniversalFiller_CoatingTestPointsPage", 
                   "b59d5e7d-8ab5-2c7f-70b8-a062817eacc7",
                  "CoatingTestPointsPage", 
                  "no description available"), new 
                UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the Output 2 page. It reuses the "OutputX_2" key and text of the expert
        /// page above, with its own identifier and item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_Output2Page_1907335637_359665482_1_Attrs()
        {
            // Six entries, vertical list, read-value access, user-level argument 1.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_Output2Page_1907335637_359665482_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "OutputX_2", 
                   "daaae6e6-fe08-c08b-999c-2f253e38276c",
                  "Output 2", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the first current-output expert page. It is paired with ExpertPage2
        /// further down. Their label keys end in _1_1 and _1_2, and their texts read "Current
        /// output 1-1" and "1-2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_Attrs()
        {
            // Here the description slot holds a page reference string, "Tooling Page#76.1",
            // instead of the placeholder text. Its partner below uses "Tooling Page #76.2", with a
            // space before the hash, so the two texts are not uniform.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "CurrentOutputXY_1_1", 
                   "a862a691-7334-3020-e431-03ca2f1de727",
                  "Current output 1-1", 
                  "Tooling Page#76.1"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the second display page, labelled "Display 2" under key "DisplayX_2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_DisplayPage2_1946654580_203433788_1_Attrs()
        {
            // Six entries. Like the current-output pages, the description carries a page
            // reference, "Tooling Page #50.2", rather than the placeholder.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayPage2_1946654580_203433788_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "DisplayX_2", 
                   "a002b5db-0203-8bc0-b0b9-8b4a30362669",
                  "Display 2", 
                  "Tooling Page #50.2"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the second current-output expert page. It matches ExpertPage1 above
        /// except for its item-list type, the key suffix _1_2, its text and its identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_Attrs()
        {
            // Six entries, vertical list, user-level argument 1.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "CurrentOutputXY_1_2", 
                   "a862a692-7335-3020-e431-03ca2f1de727",
                  "Current output 1-2", 
                  "Tooling Page #76.2"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the device information menu. It uses EnumMenuStyle.UserDefinedDialog
        /// instead of a vertical list, although its label key "DeviceInformationX" and text are the
        /// same as those of DeviceInfoPage below.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_DeviceInfo_1961183064_862378087_1_Attrs()
        {
            // Six entries. Only the style differs from the list-style menus. Access, constraint
            // and user level follow the common pattern.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.UserDefinedDialog), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfo_1961183064_862378087_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "DeviceInformationX", 
                   "1f3006e0-f9f1-6ea4-9dd3-a2898ab288f6",
                  "Device information", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the inventory counter menu, a user-defined dialog whose first user-level
        /// argument is 3, between the common 1 and the coating page's 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_InventoryCounter_1963813280_882533553_1_Attrs()
        {
            // Six entries. Its description, "Menu for the inventory counter", is one of the few
            // here that is neither the placeholder nor a page reference.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.UserDefinedDialog), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_InventoryCounter_1963813280_882533553_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "InventoryCounter", 
                   "1e413734-036e-abdc-effb-d9bca9b08fab",
                  "Inventory counter", 
                  "Menu for the inventory counter"), new 
                UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the device information page, the vertical-list counterpart of the
        /// DeviceInfo dialog above. It has the same label key and text but its own identifier and
        /// item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_DeviceInfoPage_1976468916_233893268_1_Attrs()
        {
            // Six entries, vertical list, user-level argument 1.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfoPage_1976468916_233893268_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "DeviceInformationX", 
                   "001d3146-493b-c4d0-cdf5-748592ad93c8",
                  "Device information", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the extended order code record. It is the only menu here shown as
        /// EnumMenuStyle.HorizontalList, and the only one without a UserLevelValidityAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_Attrs()
        {
            // Five entries, not six, because the user-level check is absent. The label text
            // contains the token "@1", kept verbatim, and its description is the single word
            // "Record".
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.HorizontalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "ExtendedOrderCodeX", 
                   "c5ddeefd-bf08-8faa-a698-c5d0b6c97d73",
                  "Extended order code @1", 
                  "Record")
            };
        }
        /// <summary>
        /// Attributes for the administration menu, a user-defined dialog labelled "Administration"
        /// under the key of the same name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_Management_1978406533_1354255253_1_Attrs()
        {
            // Six entries, with read-value access and user-level argument 1 like the other dialogs
            // except the inventory counter.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.UserDefinedDialog), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_Management_1978406533_1354255253_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "Administration", 
                   "cbd7eaec-05fa-87a6-aed7-8c96939f835f",
                  "Administration", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for totalizer 1. This and the next two methods differ only in the trailing
        /// index of the method name (_1, _2, _3), which is carried into the item-list type, the key
        /// TotalizerX_n, the text "Totalizer n" and the identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1_Attrs()
        {
            // Six entries. The description "Page for Totalizer setup menu" is repeated unchanged
            // on all three totalizer pages.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "TotalizerX_1", 
                   "2a763d12-3b75-0143-5a3b-3404200eea2d",
                  "Totalizer 1", 
                  "Page for Totalizer setup menu"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for totalizer 2, the second of the three indexed totalizer pages, with the
        /// key TotalizerX_2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2_Attrs()
        {
            // Six entries that mirror totalizer 1. Only the index-bearing arguments change.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "TotalizerX_2", 
                   "2a773d12-3b75-0143-5a3b-3404200eea2d",
                  "Totalizer 2", 
                  "Page for Totalizer setup menu"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for totalizer 3, the last of the indexed totalizer pages, with the key
        /// TotalizerX_3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3_Attrs()
        {
            // Six entries that mirror totalizers 1 and 2, again changing only the index-bearing
            // arguments.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "TotalizerX_3", 
                   "2a783d12-3b75-0143-5a3b-3404200eea2d",
                  "Totalizer 3", 
                  "Page for Totalizer setup menu"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the totalizer operation page. Its label key "TotalizerX" has no index,
        /// unlike the three expert pages above.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_OperationTotPage_2014832959_241654728_1_Attrs()
        {
            // Six entries, vertical list, placeholder description, user-level argument 1.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_OperationTotPage_2014832959_241654728_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "TotalizerX", 
                   "b0c6c7b1-b3fb-b5bf-daf9-cab7b08e94b4",
                  "Totalizer", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the external compensation menu, a user-defined dialog.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_ExternalCompensation_2037851406_1828870972_1_Attrs()
        {
            // Six entries. Apart from the dialog style, the constraint, access and user-level
            // entries match the common pattern.
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.UserDefinedDialog), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_ExternalCompensation_2037851406_1828870972_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "ExternalCompensation", 
                   "15242ccf-3e3f-fd04-194a-1b1357572609",
                  "External compensation", 
                  "no description available"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
        /// <summary>
        /// Attributes for the HART configuration page, labelled "Configuration" under the key of
        /// the same name.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] 
            Offline_HARTConfigPage_2044245045_571315688_1_Attrs()
        {
            // Six entries. As on the current-output and display pages, the description holds a
            // page reference, "Tooling Page #79".
            return new DataObjectDecoratorAttributeBase[] 
            { 
                new EDDMenuConstraintAttribute(), new 
                ConstantEDDMenuStyleAttribute(EnumMenuStyle.VerticalList), new 
                ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.AlwaysReadValue), new 
                ConstantEDDMenuValueListAttribute(typeof(Offline_HARTConfigPage_2044245045_571315688_1_MenuItemsList)), new 
                ConstantLabelAttribute("DeviceModelResources",
                  "Configuration", 
                   "1bcfbfd9-d1ec-bccd-d3f7-a39167896dac",
                  "Configuration", 
                  "Tooling Page #79"), new 
                UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
            };
        }
    }
}
