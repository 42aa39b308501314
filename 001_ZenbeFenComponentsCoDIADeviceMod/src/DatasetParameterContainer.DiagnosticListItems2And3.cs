/*
 * Declares the data objects for diagnostic list items 2 and 3 and builds the decorator attribute
 * arrays that describe the union value of each item. Each builder is a private static method that
 * returns a fresh array on every call, so callers can't share or change each other's arrays.
 * Builders without the _MI suffix bind the union to DeviceStates_ENUM32 with a "Diagnostics 2" or
 * "Diagnostics 3" label. Builders with _MI bind it to RemedyInformation_ENUM32 with a "Remedy
 * information" label. All of them link the item's timestamp, event category and union fields
 * through a category-specific dependency type.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjectWrapperTypes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;

    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Enumerated 32-bit union value of list item 2; every item-2 builder below uses it as the
        /// third name in its dependency list and describes it with either the device-state or the
        /// remedy enumeration.
        /// </summary>
        public EDDEnumerated32DataObject SPV_DiagListItem2Union_1;
        /// <summary>
        /// ASCII timestamp string of list item 2, named first in each item-2 dependency list, so a
        /// builder's dependency type is handed this field together with the category and union.
        /// </summary>
        public EDDStringASCIIDataObject SPV_DiagItem2Timestamp_1;
        /// <summary>
        /// Enumerated 8-bit event category of list item 3, second name in each item-3 dependency
        /// list.
        /// </summary>
        public EDDEnumerated8DataObject SPV_DiagItem3EventCategory_1;
        /// <summary>
        /// ASCII timestamp string of list item 3, named first in each item-3 dependency list.
        /// </summary>
        public EDDStringASCIIDataObject SPV_DiagItem3Timestamp_1;
        /// <summary>
        /// Enumerated 8-bit event category of list item 2, second name in each item-2 dependency
        /// list.
        /// </summary>
        public EDDEnumerated8DataObject SPV_DiagItem2EventCategory_1;
        /// <summary>
        /// Enumerated 32-bit union value of list item 3, last name in each item-3 dependency list
        /// and the subject of the item-3 help link.
        /// </summary>
        public EDDEnumerated32DataObject SPV_DiagListItem3Union_1;

        /// <summary>
        /// Remedy-side (_MI) description of the item-2 union for the Maintenance category: values
        /// come from RemedyInformation_ENUM32 and are checked by EDDEnumValidationRule, and the
        /// default is 0u.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem2Union_Local_MI_Attrs()
        {
            // The dependency name strings spell the fields declared above exactly, so renaming one
            // of those fields leaves these strings pointing at the old name unless they are edited
            // too.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Maintenance_DiagListItem2Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2e4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
        /// <summary>
        /// Device-state description of the item-2 union for the Check category, paired with the _MI
        /// builder that follows; the two differ only in dependency type, enumeration type and
        /// label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem2Union_Local_Attrs()
        {
            // Label arguments give the resource set, the key "DiagnosticsX_2", an identifier
            // string and two identical display texts; the identifier differs from the other
            // "Diagnostics 2" builders while the key stays the same.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Check_DiagListItem2Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_2", "f8412b08-d5de-93c8-a1e7-e6d2cad6c7e5", "Diagnostics 2", "Diagnostics 2")
            };
        }
        /// <summary>
        /// Remedy-side variant for the Check category on item 2; apart from its own dependency type
        /// it builds the same array as the Maintenance _MI builder, with the same label identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem2Union_Local_MI_Attrs()
        {
            // The default stays 0u in both forms, so a fresh union starts at the same raw number
            // whether it is read against the device-state or the remedy enumeration.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Check_DiagListItem2Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2e4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
        /// <summary>
        /// Device-state description of the item-2 union for the Out_Of_Specification category; its
        /// dependency type is the only entry that ties the array to this category.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem2Union_Local_Attrs()
        {
            // Attribute order matches every sibling builder: help link, read/write flags,
            // dependency, default, enumeration, constraint, user level, label.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem2Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_2", "2c274057-7029-0453-5338-450e3a0f332f", "Diagnostics 2", "Diagnostics 2")
            };
        }
        /// <summary>
        /// Remedy-side variant of the item-2 union for the Out_Of_Specification category, again
        /// bound to RemedyInformation_ENUM32.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem2Union_Local_MI_Attrs()
        {
            // The help link names the same page for every item-2 builder, whatever the category or
            // form.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem2Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2e4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
        /// <summary>
        /// Device-state description of the item-2 union for the NotCategorized category, the last
        /// plain item-2 builder, again labelled "Diagnostics 2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem2Union_Local_Attrs()
        {
            // UserLevelValidityAttribute gets 1 here as in every other builder, so no category or
            // form changes the user level of the union.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(NotCategorized_DiagListItem2Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_2", "1d294d69-694e-1125-3e18-2b12e8a5cb00", "Diagnostics 2", "Diagnostics 2")
            };
        }
        /// <summary>
        /// Remedy-side variant of the item-2 union for the NotCategorized category; like the other
        /// item-2 _MI builders it uses the remedy label identifier that begins with
        /// "6fb75076-2e4f".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem2Union_Local_MI_Attrs()
        {
            // The dependency list names item-2 fields only; the item-3 builders below carry their
            // own list with the item-3 names.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(NotCategorized_DiagListItem2Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem2Timestamp_1",
                            "SPV_DiagItem2EventCategory_1",
                            "SPV_DiagListItem2Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2e4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
        /// <summary>
        /// First item-3 builder: device-state description for the Failure category, using the
        /// item-3 help page, the item-3 field names and the "DiagnosticsX_3" label key.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem3Union_Local_Attrs()
        {
            // The dependency names are SPV_DiagItem3Timestamp_1, SPV_DiagItem3EventCategory_1 and
            // SPV_DiagListItem3Union_1, in the same order of timestamp, category and union as the
            // item-2 lists.
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Failure_DiagListItem3Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_3", "093c3853-3507-70ab-dafb-adcce5d1cb00", "Diagnostics 3", "Diagnostics 3")
            };
        }
        /// <summary>
        /// Remedy-side variant of the item-3 union for the Failure category; the item-3 _MI
        /// builders share one label identifier, which begins "6fb75076-2f4f" and so differs from
        /// the item-2 one.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem3Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Failure_DiagListItem3Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2f4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
        /// <summary>
        /// Device-state description of the item-3 union for the Maintenance category, with its own
        /// "Diagnostics 3" label identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem3Union_Local_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Maintenance_DiagListItem3Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_3", "28514c68-514d-e21f-1410-bab4dfc5ace5", "Diagnostics 3", "Diagnostics 3")
            };
        }
        /// <summary>
        /// Remedy-side variant of the item-3 union for the Maintenance category.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem3Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Maintenance_DiagListItem3Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2f4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
        /// <summary>
        /// Device-state description of the item-3 union for the Check category.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem3Union_Local_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Check_DiagListItem3Union_Local_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_3", "f8412c08-d5de-93c8-a2e7-e6d2cad6c7e5", "Diagnostics 3", "Diagnostics 3")
            };
        }
        /// <summary>
        /// Remedy-side variant of the item-3 union for the Check category, the last builder here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem3Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                new ConstantHelpLinkAttribute("SPV_DiagListItem3Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(typeof(Check_DiagListItem3Union_Local_MI_DiagnosisDep), new string[] {
                            "SPV_DiagItem3Timestamp_1",
                            "SPV_DiagItem3EventCategory_1",
                            "SPV_DiagListItem3Union_1"}),
                new ConstantU32DefaultAttribute(0u),
                new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new UserLevelValidityAttribute(1),
                new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2f4f-2a09-3264-323615325378", "Remedy information", "Remedy information")
            };
        }
    }
}
