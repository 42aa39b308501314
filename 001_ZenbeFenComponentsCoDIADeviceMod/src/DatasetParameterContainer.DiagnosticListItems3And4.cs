/*
 * Models diagnostic list items 3 and 4 of a device dataset as framework data objects, along with
 * static factories that each return the decorator attributes for one category variant of an item's
 * union value. Each item has three fields: an 8-bit enumerated event category, a 32-bit enumerated
 * union and an ASCII-string timestamp. Every factory builds a fresh array of the same eight
 * attribute kinds, varying only the dependency type, the enumeration list type and the label.
 * Plain factories pair the union with DeviceStates_ENUM32 and a "Diagnostics N" label, while each
 * _MI factory pairs it with RemedyInformation_ENUM32 and a "Remedy information" label.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    
    public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase {
        
        /// <summary>
        /// Item 4's 8-bit enumerated event category. Every item-4 factory lists it by name as one
        /// of the three inputs of its dependency.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated8DataObject SPV_DiagItem4EventCategory_1;
        
        /// <summary>
        /// Item 3's 8-bit enumerated event category, listed by name as the middle input of every
        /// item-3 dependency.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated8DataObject SPV_DiagItem3EventCategory_1;
        
        /// <summary>
        /// Item 4's union, a 32-bit enumerated object. Its width matches the
        /// ConstantU32DefaultAttribute(0u) default and the ENUM32 value lists in the item-4
        /// factories, and its own name appears in each of its dependency lists.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject SPV_DiagListItem4Union_1;
        
        /// <summary>
        /// Item 3's timestamp, held as an ASCII string object. It is the first name in each item-3
        /// dependency list.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDStringASCIIDataObject SPV_DiagItem3Timestamp_1;
        
        /// <summary>
        /// Item 3's 32-bit enumerated union. The item-3 factories describe its variants and include
        /// its own name among their dependency inputs.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated32DataObject SPV_DiagListItem3Union_1;
        
        /// <summary>
        /// Item 4's ASCII timestamp, the first name in every item-4 dependency list.
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDStringASCIIDataObject SPV_DiagItem4Timestamp_1;
        
        /// <summary>
        /// Plain Out_Of_Specification variant of item 3's union. It returns a new array on every
        /// call, so callers never share one instance. The dependency names are string literals that
        /// must match the fields above character for character, and the compiler does not check
        /// them, so renaming a field means editing each list. The 0u default lies inside the
        /// unsigned 32-bit range of the union. The values come from DeviceStates_ENUM32 and are
        /// constrained by EDDEnumValidationRule; the user level is 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem3Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem3Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_3", "2c274057-702a-0453-5338-450e3a0f3330", "Diagnostics 3", "Diagnostics 3")};
        }

        /// <summary>
        /// The _MI counterpart of the factory above. It keeps the same help page, read/write flags,
        /// dependency names, default, constraint and user level. It changes the dependency type to
        /// the _MI_DiagnosisDep class, the value list to RemedyInformation_ENUM32 and the label key
        /// to RemedyInformation. Its label identifier string is identical to the one in
        /// NotCategorized_DiagListItem3Union_Local_MI_Attrs.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem3Union_Local_MI_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem3Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2f4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }

        /// <summary>
        /// Plain NotCategorized variant of item 3's union. Compared with the plain
        /// Out_Of_Specification factory, it differs only in its dependency type and label
        /// identifier string. It keeps the DiagnosticsX_3 key, the "Diagnostics 3" texts and the
        /// DeviceStates_ENUM32 value list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem3Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(NotCategorized_DiagListItem3Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_3", "1d2a4d69-694e-1125-3e18-2b13e8a5cb00", "Diagnostics 3", "Diagnostics 3")};
        }

        /// <summary>
        /// NotCategorized _MI variant of item 3. It reuses the exact label identifier of the item-3
        /// Out_Of_Specification _MI factory. The item-4 _MI factories carry a different identifier
        /// string, so editing one group's literal leaves the other group unchanged.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem3Union_Local_MI_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(NotCategorized_DiagListItem3Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2f4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }

        /// <summary>
        /// Failure variant of item 4's union, the first item-4 factory. From here on the dependency
        /// names switch to SPV_DiagItem4Timestamp_1, SPV_DiagItem4EventCategory_1 and
        /// SPV_DiagListItem4Union_1, the help page becomes SPV_DiagListItem4Union_1_1.html and the
        /// label key becomes DiagnosticsX_4. Putting an item-3 name into one of these lists would
        /// tie this item's dependency to the other item's fields.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem4Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Failure_DiagListItem4Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_4", "093c3853-3607-70ab-dafb-aecce5d1cb00", "Diagnostics 4", "Diagnostics 4")};
        }

        /// <summary>
        /// Failure _MI variant of item 4: RemedyInformation_ENUM32 values and the RemedyInformation
        /// label. Its label identifier string is shared by every item-4 _MI factory in this class,
        /// namely Failure, Maintenance, Check and Out_Of_Specification.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem4Union_Local_MI_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Failure_DiagListItem4Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-304f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }

        /// <summary>
        /// Plain Maintenance variant of item 4. It matches the Failure factory except for its
        /// Maintenance dependency type and its own label identifier. Default 0u, user level 1 and
        /// the DeviceStates_ENUM32 list are unchanged.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem4Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Maintenance_DiagListItem4Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_4", "28514c68-514d-e21f-1510-bab4dfc5ade5", "Diagnostics 4", "Diagnostics 4")};
        }

        /// <summary>
        /// Maintenance _MI variant of item 4. Apart from the Maintenance _MI dependency type, its
        /// array is identical to the Failure _MI one, including the shared label identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem4Union_Local_MI_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Maintenance_DiagListItem4Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-304f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }

        /// <summary>
        /// Plain Check variant of item 4. It has its own dependency type and label identifier, with
        /// the same three item-4 dependency names and the DeviceStates_ENUM32 values checked by
        /// EDDEnumValidationRule.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem4Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Check_DiagListItem4Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_4", "f8412d08-d5de-93c8-a3e7-e6d2cad6c7e5", "Diagnostics 4", "Diagnostics 4")};
        }

        /// <summary>
        /// Check _MI variant of item 4. Only its dependency type sets it apart from the other
        /// item-4 _MI factories, so changes to the remedy list or label belong in all four.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem4Union_Local_MI_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Check_DiagListItem4Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-304f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }

        /// <summary>
        /// Plain Out_Of_Specification variant of item 4. It mirrors the item-3 factory of the same
        /// category with the item-4 field names, help page and DiagnosticsX_4 label. Its label
        /// identifier string is separate from item 3's.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem4Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem4Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_4", "2c274057-702b-0453-5338-450e3a0f3331", "Diagnostics 4", "Diagnostics 4")};
        }

        /// <summary>
        /// Out_Of_Specification _MI variant of item 4. It carries the shared item-4 remedy label
        /// identifier rather than the item-3 one used by the matching item-3 factory.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem4Union_Local_MI_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem4Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-304f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }

        /// <summary>
        /// Plain NotCategorized variant of item 4 and the last factory in the class. It follows the
        /// item-3 NotCategorized pattern with the item-4 names, page and label key. Its 0u default,
        /// user level 1 and DeviceStates_ENUM32 list match every other plain factory here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem4Union_Local_Attrs() {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(NotCategorized_DiagListItem4Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute(0u),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_4", "1d2b4d69-694e-1125-3e18-2b14e8a5cb00", "Diagnostics 4", "Diagnostics 4")};
        }
    }
}
