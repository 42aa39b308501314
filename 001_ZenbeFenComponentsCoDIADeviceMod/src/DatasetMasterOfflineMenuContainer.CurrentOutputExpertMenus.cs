/*
 * Builds the fixed sets of decorator attributes for a series of offline menus, pages and one
 * record of this HART device model. Each private static method allocates a new
 * DataObjectDecoratorAttributeBase array, fills its slots in a set order and returns it, so every
 * call yields fresh attribute objects and no state is kept between calls. Within each array the
 * order is: the menu constraint first, then an optional not-printable marker, then style, access,
 * the item-list type and the label, with the user-level validity attribute last where there is
 * one. The only value read from outside the methods is _String_Parameters_LocalUserLevel; because
 * static methods use it, it must be a static member or a constant of the class. Warning 1591,
 * about publicly visible members without XML documentation, is turned off for this file and
 * restored at its end.
 */
#pragma warning disable 1591

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using System.Collections.Generic;
    using global::CoDIA.BasicDataTypes;
    using global::CoDIA.BasicDataTypes.DataTypes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.FieldData;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.BatchAdjustmentMethod.MethodView;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.Browser;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.Configurator;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.DisplayMediator.DisplayView;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.Offline;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.ReportGeneration.MethodView;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.ValueMonitor;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Views.ValveDiagnostics.MethodView;
    using global::CoDIA.Extension.Frameworks.DataObjects.PropertyAlgorithms;
    using global::CoDIA.Extension.Frameworks.DataObjects.PropertyAlgorithms.Constants;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
    using global::CoDIA.Extension.EDDDataTypes;
    using global::CoDIA.Extension.Interfaces;
    using global::CoDIA.Extension.Interfaces.DataObjects;
    using global::CoDIA.Extension.Interfaces.DataObjects.Framework;
    using global::CoDIA.Extension.DataTypes;
    using global::CoDIA.Components.Navigation;
    using global::CoDIA.Components.MethodViewParameterValuePersistence.UIResources;

public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
    {
        #region Constructor, Variables & Methods
        #region OfflineMenuBase

        #region ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs
        /// <summary>
        /// Returns six attributes for a list-style, read-write entry whose items come from the
        /// nested Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_MenuItemsList type,
        /// with user level 1 attached. Because it is private and static, only code within this
        /// partial class can call it, and it reads no instance data.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_Attrs()
        {
            // The length must match the slots written below. Here that is six, for indices 0 to 5.
            // A shorter array throws IndexOutOfRangeException at the last write, and a longer one
            // leaves trailing null entries in the returned array. The same holds for every method
            // in this file.
            DataObjectDecoratorAttributeBase[] offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            // Slot 0 holds EDDMenuConstraintAttribute in every method of this file, so the
            // constraint is always the first entry of each array.
            offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            // The item list is bound with typeof, so renaming or removing the nested list type
            // makes this line fail to compile rather than fail at run time.
            offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ElectrodeCleaningCircuitry_1869087087_135147147_1_MenuItemsList));
            // All five label arguments are string literals fixed per entry. Any change to the key
            // or the texts has to be made here, in each method that uses them.
            offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","ElectrodeCleaningCircuit","9bb1c8be-bbe0-5c6d-0e0f-08e8d501f46a","Electrode cleaning circuit","no description available");
            // The first argument is the level paired with _String_Parameters_LocalUserLevel.
            // Fifteen of the eighteen methods here pass 1. The coating test points page passes 4,
            // the inventory counter passes 3, and the order-code record has no user-level
            // attribute at all.
            offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            // A new array is built on each call; nothing is cached, so callers may change the
            // returned array without affecting later calls.
            return offline_ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs;
        }
        #endregion// ElectrodeCleaningCircuitry_1869087087_135147147_1Attrs

        #region OutputValuesExpertPage2_1898716992_1330342154_1Attrs
        /// <summary>
        /// Same six-slot list layout as the electrode entry, but it points at the
        /// OutputValuesExpertPage2 item list. Its label key "OutputX_2" and text "Output 2" also
        /// appear in Offline_Output2Page_1907335637_359665482_1_Attrs. The two differ only in the
        /// third label string and in the item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_OutputValuesExpertPage2_1898716992_1330342154_1_Attrs()
        {
            // Six slots, indices 0 to 5, as in the other list-style entries with a user level.
            DataObjectDecoratorAttributeBase[] offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_OutputValuesExpertPage2_1898716992_1330342154_1_MenuItemsList));
            // Same key and default text as the Output2Page label below. The two entries are told
            // apart by their third label string and their item-list type, not by this text.
            offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","OutputX_2","55225723-2825-c278-b1d3-8f96b1b39f17","Output 2","no description available");
            offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_OutputValuesExpertPage2_1898716992_1330342154_1Attrs;
        }
        #endregion// OutputValuesExpertPage2_1898716992_1330342154_1Attrs

        #region CoatingTestPointsPage_1903038356_235662438_1Attrs
        /// <summary>
        /// Builds seven attributes instead of six because a NotPrintableAttribute sits at slot 1.
        /// This moves style, access, item list, label and user level up by one, to slots 2 through
        /// 6.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CoatingTestPointsPage_1903038356_235662438_1_Attrs()
        {
            // Length 7 matches the highest index written, 6. Adding or removing the not-printable
            // marker means changing this length and renumbering every slot that follows it.
            DataObjectDecoratorAttributeBase[] offline_CoatingTestPointsPage_1903038356_235662438_1Attrs =
            new DataObjectDecoratorAttributeBase[7];
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[0] = new EDDMenuConstraintAttribute();
            // Only this entry in the file carries NotPrintableAttribute; all other methods go
            // straight from the constraint to the style.
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[1] = new NotPrintableAttribute() ;
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CoatingTestPointsPage_1903038356_235662438_1_MenuItemsList));
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[5] = new ConstantLabelAttribute("DeviceModelResources","UniversalFiller_CoatingTestPointsPage","b59d5e7d-8ab5-2c7f-70b8-a062817eacc7","CoatingTestPointsPage","no description available");
            // Level 4 is the highest level passed in this file. The other entries use 1 or 3, or
            // none.
            offline_CoatingTestPointsPage_1903038356_235662438_1Attrs[6] = new UserLevelValidityAttribute(4,_String_Parameters_LocalUserLevel);
            return offline_CoatingTestPointsPage_1903038356_235662438_1Attrs;
        }
        #endregion// CoatingTestPointsPage_1903038356_235662438_1Attrs

        #region Output2Page_1907335637_359665482_1Attrs
        /// <summary>
        /// Six-slot list entry sharing the "OutputX_2" key and "Output 2" text with the
        /// OutputValuesExpertPage2 entry above. Its own item list is
        /// Offline_Output2Page_1907335637_359665482_1_MenuItemsList.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Output2Page_1907335637_359665482_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_Output2Page_1907335637_359665482_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_Output2Page_1907335637_359665482_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_Output2Page_1907335637_359665482_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_Output2Page_1907335637_359665482_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_Output2Page_1907335637_359665482_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Output2Page_1907335637_359665482_1_MenuItemsList));
            // Only the third string here differs from the OutputValuesExpertPage2 label. Editing
            // the shared key or text in one place leaves the other entry unchanged.
            offline_Output2Page_1907335637_359665482_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","OutputX_2","daaae6e6-fe08-c08b-999c-2f253e38276c","Output 2","no description available");
            offline_Output2Page_1907335637_359665482_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_Output2Page_1907335637_359665482_1Attrs;
        }
        #endregion// Output2Page_1907335637_359665482_1Attrs

        #region CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs
        /// <summary>
        /// List-style, read-write entry with six slots and user level 1, paired with the
        /// ExpertPage2 method below. The two differ in the item-list type and the label strings;
        /// the shared number in their names does not make them share any data.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_MenuItemsList));
            // Unlike most labels here, the description is not the "no description available"
            // placeholder but a page reference, kept exactly as written.
            offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","CurrentOutputXY_1_1","a862a691-7334-3020-e431-03ca2f1de727","Current output 1-1","Tooling Page#76.1");
            offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs;
        }
        #endregion// CurrentOutput_X_ExpertPage1_1929636164_712628691_1Attrs

        #region DisplayPage2_1946654580_203433788_1Attrs
        /// <summary>
        /// Six-slot list entry for the second display page. Its label also carries a page-reference
        /// description instead of the placeholder.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DisplayPage2_1946654580_203433788_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_DisplayPage2_1946654580_203433788_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_DisplayPage2_1946654580_203433788_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_DisplayPage2_1946654580_203433788_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_DisplayPage2_1946654580_203433788_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_DisplayPage2_1946654580_203433788_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayPage2_1946654580_203433788_1_MenuItemsList));
            // Key "DisplayX_2" with default text "Display 2"; all five strings are fixed literals
            // for this entry only.
            offline_DisplayPage2_1946654580_203433788_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","DisplayX_2","a002b5db-0203-8bc0-b0b9-8b4a30362669","Display 2","Tooling Page #50.2");
            offline_DisplayPage2_1946654580_203433788_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_DisplayPage2_1946654580_203433788_1Attrs;
        }
        #endregion// DisplayPage2_1946654580_203433788_1Attrs

        #region CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs
        /// <summary>
        /// Counterpart of the ExpertPage1 method: the same layout and level, with key
        /// "CurrentOutputXY_1_2" and its own item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_MenuItemsList));
            // Uses a page-reference description, like the ExpertPage1 label.
            offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","CurrentOutputXY_1_2","a862a692-7335-3020-e431-03ca2f1de727","Current output 1-2","Tooling Page #76.2");
            offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs;
        }
        #endregion// CurrentOutput_X_ExpertPage2_1953190596_712628691_1Attrs

        #region DeviceInfo_1961183064_862378087_1Attrs
        /// <summary>
        /// Uses EnumMenuStyle.Menu rather than List, as do the InventoryCounter, Management and
        /// ExternalCompensation entries. The order-code record uses Record, and every other entry
        /// in this file uses List.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DeviceInfo_1961183064_862378087_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_DeviceInfo_1961183064_862378087_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_DeviceInfo_1961183064_862378087_1Attrs[0] = new EDDMenuConstraintAttribute();
            // Slot 1 is the only slot that varies between Menu, List and Record across this file.
            // The layout of the remaining slots does not depend on it.
            offline_DeviceInfo_1961183064_862378087_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            offline_DeviceInfo_1961183064_862378087_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_DeviceInfo_1961183064_862378087_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfo_1961183064_862378087_1_MenuItemsList));
            // The key "DeviceInformationX" and text "Device information" are shared with the
            // DeviceInfoPage entry. There the style is List and the third string and item list
            // differ.
            offline_DeviceInfo_1961183064_862378087_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","DeviceInformationX","1f3006e0-f9f1-6ea4-9dd3-a2898ab288f6","Device information","no description available");
            offline_DeviceInfo_1961183064_862378087_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_DeviceInfo_1961183064_862378087_1Attrs;
        }
        #endregion// DeviceInfo_1961183064_862378087_1Attrs

        #region InventoryCounter_1963813280_882533553_1Attrs
        /// <summary>
        /// Menu-style entry with six slots. It is the only one that pairs the validity attribute
        /// with level 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_InventoryCounter_1963813280_882533553_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_InventoryCounter_1963813280_882533553_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_InventoryCounter_1963813280_882533553_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_InventoryCounter_1963813280_882533553_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            offline_InventoryCounter_1963813280_882533553_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_InventoryCounter_1963813280_882533553_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_InventoryCounter_1963813280_882533553_1_MenuItemsList));
            // One of the few labels with its own description text instead of the placeholder.
            offline_InventoryCounter_1963813280_882533553_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","InventoryCounter","1e413734-036e-abdc-effb-d9bca9b08fab","Inventory counter","Menu for the inventory counter");
            // Level 3 here, against 1 for most entries and 4 for the coating test points page.
            offline_InventoryCounter_1963813280_882533553_1Attrs[5] = new UserLevelValidityAttribute(3,_String_Parameters_LocalUserLevel);
            return offline_InventoryCounter_1963813280_882533553_1Attrs;
        }
        #endregion// InventoryCounter_1963813280_882533553_1Attrs

        #region DeviceInfoPage_1976468916_233893268_1Attrs
        /// <summary>
        /// List-style counterpart of the DeviceInfo menu. It has the same label key and text but a
        /// different third label string and its own item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_DeviceInfoPage_1976468916_233893268_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_DeviceInfoPage_1976468916_233893268_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_DeviceInfoPage_1976468916_233893268_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_DeviceInfoPage_1976468916_233893268_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_DeviceInfoPage_1976468916_233893268_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_DeviceInfoPage_1976468916_233893268_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfoPage_1976468916_233893268_1_MenuItemsList));
            // Same key as the DeviceInfo label. Only the third string and the surrounding style
            // set the two entries apart.
            offline_DeviceInfoPage_1976468916_233893268_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","DeviceInformationX","001d3146-493b-c4d0-cdf5-748592ad93c8","Device information","no description available");
            offline_DeviceInfoPage_1976468916_233893268_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_DeviceInfoPage_1976468916_233893268_1Attrs;
        }
        #endregion// DeviceInfoPage_1976468916_233893268_1Attrs

        #region Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs
        /// <summary>
        /// Builds five attributes and is the only entry here styled as Record. It adds no
        /// UserLevelValidityAttribute, so this method attaches no user-level value to the record.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_Attrs()
        {
            // Length 5 covers indices 0 to 4. Adding a user-level attribute would need length 6
            // and a write to slot 5.
            DataObjectDecoratorAttributeBase[] offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs =
            new DataObjectDecoratorAttributeBase[5];
            offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs[0] = new EDDMenuConstraintAttribute();
            // EnumMenuStyle.Record appears only here. All other entries use Menu or List.
            offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Record);
            offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_MenuItemsList));
            // The default text is kept verbatim, including "@1". The description field holds
            // "Record" rather than the placeholder used by most labels.
            offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","ExtendedOrderCodeX","c5ddeefd-bf08-8faa-a698-c5d0b6c97d73","Extended order code @1","Record");
            return offline_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs;
        }
        #endregion// Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1Attrs

        #region Management_1978406533_1354255253_1Attrs
        /// <summary>
        /// Menu-style, read-write entry with six slots and user level 1. Its key and default text
        /// are both "Administration".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_Management_1978406533_1354255253_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_Management_1978406533_1354255253_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_Management_1978406533_1354255253_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_Management_1978406533_1354255253_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            offline_Management_1978406533_1354255253_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_Management_1978406533_1354255253_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Management_1978406533_1354255253_1_MenuItemsList));
            // Label with the placeholder description. The key is the same word as the default
            // text.
            offline_Management_1978406533_1354255253_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","Administration","cbd7eaec-05fa-87a6-aed7-8c96939f835f","Administration","no description available");
            offline_Management_1978406533_1354255253_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_Management_1978406533_1354255253_1Attrs;
        }
        #endregion// Management_1978406533_1354255253_1Attrs

        #region TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs
        /// <summary>
        /// First of three totalizer page methods. They differ only in the trailing _1, _2 or _3 of
        /// their names and item-list types, and in the label's key, third string and default text.
        /// All three share style, access, level 1 and the description "Page for Totalizer setup
        /// menu", so a change to one has to be repeated in the others to keep them alike.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1_MenuItemsList));
            // Key "TotalizerX_1" and text "Totalizer 1". The sibling methods use the _2 and _3
            // forms.
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","TotalizerX_1","2a763d12-3b75-0143-5a3b-3404200eea2d","Totalizer 1","Page for Totalizer setup menu");
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs;
        }
        #endregion// TotalInventoryCounterExpertPage_2007123041_1403155563_1Attrs

        #region TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs
        /// <summary>
        /// Second totalizer page. It has the same layout as the first, with the _2 item-list type
        /// and label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs[0] = new EDDMenuConstraintAttribute();
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2_MenuItemsList));
            // Key "TotalizerX_2" and text "Totalizer 2", with the shared totalizer description.
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","TotalizerX_2","2a773d12-3b75-0143-5a3b-3404200eea2d","Totalizer 2","Page for Totalizer setup menu");
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs;
        }
        #endregion// TotalInventoryCounterExpertPage_2007123041_1403155563_2Attrs

        #region TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs
        /// <summary>
        /// Third totalizer page. It has the same layout as the first two, with the _3 item-list
        /// type and label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs[0] = new EDDMenuConstraintAttribute();
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3_MenuItemsList));
            // Key "TotalizerX_3" and text "Totalizer 3", with the shared totalizer description.
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","TotalizerX_3","2a783d12-3b75-0143-5a3b-3404200eea2d","Totalizer 3","Page for Totalizer setup menu");
            offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs;
        }
        #endregion// TotalInventoryCounterExpertPage_2007123041_1403155563_3Attrs

        #region OperationTotPage_2014832959_241654728_1Attrs
        /// <summary>
        /// List-style page with six slots and user level 1. Its label key "TotalizerX" carries no
        /// number suffix, unlike the three totalizer pages above.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_OperationTotPage_2014832959_241654728_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_OperationTotPage_2014832959_241654728_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_OperationTotPage_2014832959_241654728_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_OperationTotPage_2014832959_241654728_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_OperationTotPage_2014832959_241654728_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_OperationTotPage_2014832959_241654728_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_OperationTotPage_2014832959_241654728_1_MenuItemsList));
            // Placeholder description; the default text is "Totalizer".
            offline_OperationTotPage_2014832959_241654728_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","TotalizerX","b0c6c7b1-b3fb-b5bf-daf9-cab7b08e94b4","Totalizer","no description available");
            offline_OperationTotPage_2014832959_241654728_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_OperationTotPage_2014832959_241654728_1Attrs;
        }
        #endregion// OperationTotPage_2014832959_241654728_1Attrs

        #region ExternalCompensation_2037851406_1828870972_1Attrs
        /// <summary>
        /// Menu-style entry with six slots and user level 1. Its items come from the
        /// ExternalCompensation item-list type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_ExternalCompensation_2037851406_1828870972_1_Attrs()
        {
            // Six slots, indices 0 to 5.
            DataObjectDecoratorAttributeBase[] offline_ExternalCompensation_2037851406_1828870972_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_ExternalCompensation_2037851406_1828870972_1Attrs[0] = new EDDMenuConstraintAttribute();
            // Menu style, as in the DeviceInfo, InventoryCounter and Management entries.
            offline_ExternalCompensation_2037851406_1828870972_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
            offline_ExternalCompensation_2037851406_1828870972_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_ExternalCompensation_2037851406_1828870972_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ExternalCompensation_2037851406_1828870972_1_MenuItemsList));
            offline_ExternalCompensation_2037851406_1828870972_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","ExternalCompensation","15242ccf-3e3f-fd04-194a-1b1357572609","External compensation","no description available");
            offline_ExternalCompensation_2037851406_1828870972_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            return offline_ExternalCompensation_2037851406_1828870972_1Attrs;
        }
        #endregion// ExternalCompensation_2037851406_1828870972_1Attrs

        #region HARTConfigPage_2044245045_571315688_1Attrs
        /// <summary>
        /// Last list-style page in this file, with six slots and user level 1. Its label carries a
        /// page-reference description instead of the placeholder.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Offline_HARTConfigPage_2044245045_571315688_1_Attrs()
        {
            // Six slots, indices 0 to 5. The same length check applies as for every other method
            // here.
            DataObjectDecoratorAttributeBase[] offline_HARTConfigPage_2044245045_571315688_1Attrs =
            new DataObjectDecoratorAttributeBase[6];
            offline_HARTConfigPage_2044245045_571315688_1Attrs[0] = new EDDMenuConstraintAttribute();
            offline_HARTConfigPage_2044245045_571315688_1Attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.List);
            offline_HARTConfigPage_2044245045_571315688_1Attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWrite);
            offline_HARTConfigPage_2044245045_571315688_1Attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTConfigPage_2044245045_571315688_1_MenuItemsList));
            // Key and default text are both "Configuration". The description holds the page
            // reference as a literal string.
            offline_HARTConfigPage_2044245045_571315688_1Attrs[4] = new ConstantLabelAttribute("DeviceModelResources","Configuration","1bcfbfd9-d1ec-bccd-d3f7-a39167896dac","Configuration","Tooling Page #79");
            offline_HARTConfigPage_2044245045_571315688_1Attrs[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);
            // Returns the freshly built array, like every other method in this file.
            return offline_HARTConfigPage_2044245045_571315688_1Attrs;
        }
        #endregion// HARTConfigPage_2044245045_571315688_1Attrs

        #endregion // OfflineMenuBase

        #endregion // Constructor, Variables & Methods
    }
}

#pragma warning restore 1591
