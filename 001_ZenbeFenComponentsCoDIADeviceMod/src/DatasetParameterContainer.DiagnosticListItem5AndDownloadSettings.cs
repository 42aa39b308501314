/*
 * Declares one part of a data-object container whose public EDD data-object fields cover a tag, an
 * up/download selector, an access code, a user level, and the timestamp, event category and union
 * value of diagnostic list items 4 and 5. Each field carries a constant U16 default, and every
 * field except UpDownloadDatasetParameter also carries a constant index. Private static methods
 * each return an array of decorator attributes combining help links, defaults, enumeration lists,
 * validation constraints, labels and dependency declarations. A dependency names a rule type and
 * an ordered list of input names written as plain strings, so it reaches the fields only through
 * those strings. The item-5 union value gets ten attribute sets: one plain and one _MI set for
 * each of five categories.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ModelMetadata;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    
    
    /// <summary>
    /// Data object container for dynamic data.
    /// </summary>
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        
        /// <summary>
        /// Tag is the only field here with a constant index outside the 16–23 range used by the
        /// STD_ and SPV_ fields; its string default, regex and size limit come from Tag_Attrs.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)142)]
        [ConstantIndexAttribute((ushort)291)]
        public EDDStringASCIIDataObject Tag;
        
        /// <summary>
        /// Has a default but no ConstantIndexAttribute, unlike every other field in this part.
        /// CountDownloadParameter_Attrs names it as the single input of CountDownloadParameterRule.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)5)]
        public EDDEnumerated16DataObject UpDownloadDatasetParameter;
        
        /// <summary>
        /// Fourth input of UserLevelRule in LocalUserLevel_Attrs. Renaming this field means editing
        /// that string list too, because the reference is by string.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)259)]
        [ConstantIndexAttribute((ushort)18)]
        public EDDU16DataObject STD_AccessCode_1;
        
        /// <summary>
        /// First input of UserLevelRule in LocalUserLevel_Attrs. It is typed as a 16-bit
        /// enumeration, while that attribute set supplies a 32-bit integer default of 1.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)2528)]
        [ConstantIndexAttribute((ushort)17)]
        public EDDEnumerated16DataObject STD_UserLevel_1;
        
        /// <summary>
        /// First input of every item-5 union dependency below. All ten item-5 attribute sets list
        /// it in that position.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)7575)]
        [ConstantIndexAttribute((ushort)16)]
        public EDDStringASCIIDataObject SPV_DiagItem5Timestamp_1;
        
        /// <summary>
        /// Second input of the item-4 dependency in
        /// NotCategorized_DiagListItem4Union_Local_MI_Attrs. It is an 8-bit enumeration, whereas
        /// the union values are 32-bit.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)7068)]
        [ConstantIndexAttribute((ushort)22)]
        public EDDEnumerated8DataObject SPV_DiagItem4EventCategory_1;
        
        /// <summary>
        /// Third input, after the timestamp and the event category, of every item-5 union
        /// dependency. Each of those attribute sets gives it a U32 default of 0.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)25000)]
        [ConstantIndexAttribute((ushort)19)]
        public EDDEnumerated32DataObject SPV_DiagListItem5Union_1;
        
        [ConstantU16DefaultAttribute((ushort)20800)]
        [ConstantIndexAttribute((ushort)20)]
        public EDDEnumerated32DataObject SPV_DiagListItem4Union_1;
        
        /// <summary>
        /// Second input of every item-5 union dependency, always placed between the item-5
        /// timestamp and the item-5 union value.
        /// </summary>
        [ConstantU16DefaultAttribute((ushort)7147)]
        [ConstantIndexAttribute((ushort)21)]
        public EDDEnumerated8DataObject SPV_DiagItem5EventCategory_1;
        
        [ConstantU16DefaultAttribute((ushort)7053)]
        [ConstantIndexAttribute((ushort)23)]
        public EDDStringASCIIDataObject SPV_DiagItem4Timestamp_1;
        
        /// <summary>
        /// Builds the only item-4 attribute set in this part. It uses RemedyInformation_ENUM32 like
        /// the item-5 _MI sets, but its dependency reads the item-4 timestamp, category and union
        /// fields, and its label GUID differs from the one shared by the item-5 _MI sets.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem4Union_Local_MI_Attrs()
        {
            // The dependency input order is timestamp, event category, union value. The dependency
            // type receives these names in this order, so swapping entries changes what it is
            // given.
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem4Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(NotCategorized_DiagListItem4Union_Local_MI_DiagnosisDep), new string[3] {
                            "SPV_DiagItem4Timestamp_1",
                            "SPV_DiagItem4EventCategory_1",
                            "SPV_DiagListItem4Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-304f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }
        
        /// <summary>
        /// Plain Failure set for the item-5 union value. The plain sets list values from
        /// DeviceStates_ENUM32 under the DiagnosticsX_5 label, and the _MI sets list
        /// RemedyInformation_ENUM32 under the RemedyInformation label.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem5Union_Local_Attrs()
        {
            // EDDEnumValidationRule checks the value against the enumeration named in
            // ConstantEDDEnumeratedListAttribute. A value of 0 passes only if that enumeration
            // contains 0.
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Failure_DiagListItem5Union_Local_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_5", "093c3853-3707-70ab-dafb-afcce5d1cb00", "Diagnostics 5", "Diagnostics 5")};
        }
        
        /// <summary>
        /// Failure counterpart that uses remedy information. All five item-5 _MI sets carry an
        /// identical label entry, key and GUID included, and differ only in their dependency type.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem5Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Failure_DiagListItem5Union_Local_MI_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-314f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }
        
        /// <summary>
        /// Maintenance variant of the plain item-5 set. It matches the Failure set except for its
        /// dependency type and label GUID.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem5Union_Local_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Maintenance_DiagListItem5Union_Local_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_5", "28514c68-514d-e21f-1610-bab4dfc5aee5", "Diagnostics 5", "Diagnostics 5")};
        }
        
        /// <summary>
        /// Maintenance variant with remedy information. Its dependency inputs are identical to
        /// those of every other item-5 set.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem5Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Maintenance_DiagListItem5Union_Local_MI_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-314f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }
        
        /// <summary>
        /// Check variant of the plain item-5 set. As in every plain set,
        /// DeviceReadableWritableAttribute is given true, false, the U32 default is 0 and the help
        /// link is shared.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem5Union_Local_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Check_DiagListItem5Union_Local_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_5", "f8412e08-d5de-93c8-a4e7-e6d2cad6c7e5", "Diagnostics 5", "Diagnostics 5")};
        }
        
        /// <summary>
        /// Check variant with remedy information. Its content is the same as the other item-5 _MI
        /// sets apart from Check_DiagListItem5Union_Local_MI_DiagnosisDep.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem5Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Check_DiagListItem5Union_Local_MI_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-314f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }
        
        /// <summary>
        /// Out_Of_Specification variant of the plain item-5 set. Only its dependency type and label
        /// GUID differ from the other plain sets.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem5Union_Local_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem5Union_Local_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_5", "2c274057-702c-0453-5338-450e3a0f3332", "Diagnostics 5", "Diagnostics 5")};
        }
        
        /// <summary>
        /// Out_Of_Specification variant with remedy information. It follows the same layout as the
        /// remaining _MI sets.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem5Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(Out_Of_Specification_DiagListItem5Union_Local_MI_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-314f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }
        
        /// <summary>
        /// NotCategorized variant of the plain item-5 set. It completes the five plain categories.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem5Union_Local_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(NotCategorized_DiagListItem5Union_Local_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_5", "1d2c4d69-694e-1125-3e18-2b15e8a5cb00", "Diagnostics 5", "Diagnostics 5")};
        }
        
        /// <summary>
        /// NotCategorized variant with remedy information for item 5. Unlike the item-4
        /// NotCategorized set, its inputs are the item-5 fields.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem5Union_Local_MI_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute("SPV_DiagListItem5Union_1_1.html"),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(NotCategorized_DiagListItem5Union_Local_MI_DiagnosisDep), new string[3] {
                            "SPV_DiagItem5Timestamp_1",
                            "SPV_DiagItem5EventCategory_1",
                            "SPV_DiagListItem5Union_1"}),
                    new ConstantU32DefaultAttribute((uint)0),
                    new ConstantEDDEnumeratedListAttribute(typeof(RemedyInformation_ENUM32)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new UserLevelValidityAttribute(1),
                    new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-314f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
        }
        
        /// <summary>
        /// The only method here marked with StructContainerElementAttribute, which links these
        /// attributes by name to the Tag field.
        /// </summary>
        [StructContainerElementAttribute("Tag")]
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] Tag_Attrs()
        {
            // The pattern cannot match an empty string because it needs at least one character;
            // for example, the 10-character default "DefaultTag" matches. The upper bound of 36 in
            // the pattern agrees with EDDStringSizeAttribute(36), so both values must change
            // together.
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute(""),
                    new ConstantStringDefaultAttribute("DefaultTag"),
                    new ConstantStringValidationRegexAttribute(".{1,36}"),
                    new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "Tag", "5952ee00-9445-45f1-842c-c2e839ba3b83", "Tag", "DTM Tag"),
                    new ConstantHelpAttribute("DeviceModelResources", "TagHelp", "d325091c-85f1-4ab1-bd92-8e14343ba603", "This is the device tag", "Tag of business object"),
                    new UserLevelValidityAttribute(1),
                    new ConstantEDDVariableStyleAttribute("userspecific style"),
                    new EDDStringSizeAttribute(36)};
        }
        
        /// <summary>
        /// Declares a non-persistent value with no constraints and an I32 default of 1. Its value
        /// comes from UserLevelRule, which takes five inputs.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] LocalUserLevel_Attrs()
        {
            // The rule's inputs combine two fields of this container (the user level and the
            // access code) with three paths prefixed by ^. for user level id, dataset lock and
            // offline state. The rule receives them in the order listed.
            return new DataObjectDecoratorAttributeBase[] {
                    new ConstantHelpLinkAttribute(""),
                    new NotPersistentAttribute(),
                    new NoConstraintsAttribute(),
                    new DeviceReadableWritableAttribute(true, false),
                    new DependencyAttribute(typeof(UserLevelRule), new string[5] {
                            "STD_UserLevel_1",
                            "^.UserInformation.UserLevel.Id",
                            "STD_AccessCode_1",
                            "^.DatasetState.DataSetLocked",
                            "^.DatasetState.IsOfflineDataset"}),
                    new ConstantI32DefaultAttribute(1)};
        }
        
        /// <summary>
        /// A plain enumerated 8-bit value: no constraints, a byte default of 0, and its values
        /// taken from DownloadMode_ENUM8. There is no dependency, so nothing here recomputes it.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] DownloadMode_Attrs()
        {
            // A default of 0 is checked against nothing, because NoConstraintsAttribute replaces
            // the enumeration validation rule used by the diagnostic sets.
            return new DataObjectDecoratorAttributeBase[] {
                    new NoConstraintsAttribute(),
                    new DeviceReadableWritableAttribute(true, false),
                    new ConstantU8DefaultAttribute(((byte)(0))),
                    new ConstantEDDEnumeratedListAttribute(typeof(DownloadMode_ENUM8))};
        }
        
        /// <summary>
        /// A non-persistent U16 value with a default of 269, recomputed by
        /// CountDownloadParameterRule from UpDownloadDatasetParameter.
        /// </summary>
        [RulesAndDependenciesNotRequiredAttribute()]
        private static DataObjectDecoratorAttributeBase[] CountDownloadParameter_Attrs()
        {
            // Since the value is not persistent, it starts from the 269 default until the rule
            // sets it. The rule's one input is the field named in the string list.
            return new DataObjectDecoratorAttributeBase[] {
                    new NoConstraintsAttribute(),
                    new NotPersistentAttribute(),
                    new DependencyAttribute(typeof(CountDownloadParameterRule), new string[1] {
                            "UpDownloadDatasetParameter"}),
                    new ConstantU16DefaultAttribute((ushort)269)};
        }
    }
}
