/*
 * Declares the diagnosis data objects of a device dataset as public fields and provides static
 * factories that build the attribute sets describing them. Two diagnosis entries are modeled, each
 * made of a timestamp string, an 8-bit event category and a 32-bit enumerated value. Every factory
 * returns a new array that combines a help link, read/write flags, a dependency class tied to the
 * three fields of one entry, a zero default, an enumeration list, an enum validation rule, the
 * Advanced user level and a localized label. The factories come in pairs: the plain one lists
 * DeviceStates_ENUM32 under a "Diagnostics N" label, and the _MI one lists
 * RemedyInformation_ENUM32 under a "Remedy information" label.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Exceptions;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.BasicDataTypes.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	#region DataObjectContainer

	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		#region DataObjects

        #region SPV_DiagItem1Timestamp_1

        /// <summary>
        /// Timestamp text of the first diagnosis entry. Its field name is the first of the three
        /// strings passed to every item-1 DependencyAttribute below, so renaming this field means
        /// changing those strings too.
        /// </summary>
        public EDDStringASCIIDataObject SPV_DiagItem1Timestamp_1;

        #endregion

        #region SPV_DiagListItem2Union_1

        /// <summary>
        /// 32-bit enumerated value of the second diagnosis entry, named as the third source in each
        /// item-2 DependencyAttribute. The factories directly below describe the first entry and
        /// reference SPV_DiagListItem1Union_1, not this field.
        /// </summary>
        public EDDEnumerated32DataObject SPV_DiagListItem2Union_1;

        #region Constant Attributes

        /// <summary>
        /// Builds the item-1 attribute set for the Failure case. The dependency class
        /// Failure_DiagListItem1Union_Local_DiagnosisDep is given the first entry's timestamp,
        /// event category and enumerated value, in that order, and the value list comes from
        /// DeviceStates_ENUM32. Each call creates a new array and new attribute instances, so no
        /// result is shared between calls.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem1Union_Local_Attrs()
        {
            // The default is written as (uint)0UL, which is zero as an unsigned 32-bit value and
            // matches the 32-bit enumerated union fields. The item is marked with the Advanced
            // user level, and EDDEnumValidationRule is attached as the constraint type next to the
            // enumeration list.
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Failure_DiagListItem1Union_Local_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_1", "093c3853-3307-70ab-dafb-abcce5d1cb00", "Diagnostics 1", "Diagnostics 1")};
            return DataAttributes;
        }
        /// <summary>
        /// Companion of the Failure factory above. It differs only in the _MI dependency class, the
        /// RemedyInformation_ENUM32 list and the "Remedy information" label, and it names the same
        /// three dependency sources in the same order.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem1Union_Local_MI_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Failure_DiagListItem1Union_Local_MI_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(RemedyInformation_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2d4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
            return DataAttributes;
        }
        /// <summary>
        /// Maintenance counterpart for item 1, with the same layout as the Failure factory. It uses
        /// Maintenance_DiagListItem1Union_Local_DiagnosisDep as the dependency and carries its own
        /// label id string.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem1Union_Local_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Maintenance_DiagListItem1Union_Local_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_1", "28514c68-514d-e21f-1210-bab4dfc5aae5", "Diagnostics 1", "Diagnostics 1")};
            return DataAttributes;
        }
        /// <summary>
        /// Maintenance _MI variant. Its label id string is identical to the one in the other item-1
        /// _MI factories, while each plain item-1 factory carries a distinct id.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem1Union_Local_MI_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Maintenance_DiagListItem1Union_Local_MI_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(RemedyInformation_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2d4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
            return DataAttributes;
        }
        /// <summary>
        /// Check case for item 1, again using DeviceStates_ENUM32 and the "Diagnostics 1" label.
        /// Only the dependency class and the label id differ from the other plain factories.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem1Union_Local_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Check_DiagListItem1Union_Local_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_1", "f8412a08-d5de-93c8-a0e7-e6d2cad6c7e5", "Diagnostics 1", "Diagnostics 1")};
            return DataAttributes;
        }
        /// <summary>
        /// Check _MI variant. It pairs the remedy enumeration and label with
        /// Check_DiagListItem1Union_Local_MI_DiagnosisDep, which is bound to the same three item-1
        /// fields.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Check_DiagListItem1Union_Local_MI_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Check_DiagListItem1Union_Local_MI_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(RemedyInformation_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2d4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
            return DataAttributes;
        }
        /// <summary>
        /// Out-of-specification case for item 1, built the same way as the other plain factories.
        /// Each factory writes its array inline, so a change to a shared part such as the help
        /// link, the read/write flags or the user level has to be repeated in every factory.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem1Union_Local_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Out_Of_Specification_DiagListItem1Union_Local_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_1", "2c274057-7028-0453-5338-450e3a0f332e", "Diagnostics 1", "Diagnostics 1")};
            return DataAttributes;
        }
        /// <summary>
        /// Out-of-specification _MI variant, pairing the remedy enumeration with its own dependency
        /// class and the shared remedy label id.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Out_Of_Specification_DiagListItem1Union_Local_MI_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Out_Of_Specification_DiagListItem1Union_Local_MI_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(RemedyInformation_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2d4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
            return DataAttributes;
        }
        /// <summary>
        /// Not-categorized case for item 1. It completes the five plain item-1 factories: Failure,
        /// Maintenance, Check, Out_Of_Specification and NotCategorized.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem1Union_Local_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(NotCategorized_DiagListItem1Union_Local_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_1", "1d284d69-694e-1125-3e18-2b11e8a5cb00", "Diagnostics 1", "Diagnostics 1")};
            return DataAttributes;
        }
        /// <summary>
        /// Not-categorized _MI variant. Like every item-1 factory, it links the help page
        /// SPV_DiagListItem1Union_1_1.html and names the item-1 timestamp, category and union
        /// fields as its sources.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] NotCategorized_DiagListItem1Union_Local_MI_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem1Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(NotCategorized_DiagListItem1Union_Local_MI_DiagnosisDep),
                    "SPV_DiagItem1Timestamp_1",
                    "SPV_DiagItem1EventCategory_1",
					"SPV_DiagListItem1Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(RemedyInformation_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2d4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
            return DataAttributes;
        }
        #endregion

        #endregion

        #region SPV_DiagItem1EventCategory_1

        /// <summary>
        /// 8-bit enumerated event category of the first entry. It is the middle source string in
        /// every item-1 dependency, listed after the timestamp and before the enumerated value.
        /// </summary>
        public EDDEnumerated8DataObject SPV_DiagItem1EventCategory_1;

        #endregion

        #region SPV_DiagItem2Timestamp_1

        /// <summary>
        /// Timestamp text of the second entry. It is the first source named in the item-2
        /// dependencies, so renaming it means changing those strings.
        /// </summary>
        public EDDStringASCIIDataObject SPV_DiagItem2Timestamp_1;

        #endregion

        #region SPV_DiagListItem1Union_1

        /// <summary>
        /// 32-bit enumerated value of the first entry and the third source in every item-1
        /// dependency. The factories directly below describe the second entry and name
        /// SPV_DiagListItem2Union_1 instead.
        /// </summary>
        public EDDEnumerated32DataObject SPV_DiagListItem1Union_1;

        #region Constant Attributes

        /// <summary>
        /// Failure factory for item 2, with the same shape as the item-1 version. Its dependency
        /// sources are the SPV_DiagItem2 timestamp and event category plus
        /// SPV_DiagListItem2Union_1, its help link is SPV_DiagListItem2Union_1_1.html, and its
        /// label reads "Diagnostics 2".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem2Union_Local_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Failure_DiagListItem2Union_Local_DiagnosisDep),
                    "SPV_DiagItem2Timestamp_1",
                    "SPV_DiagItem2EventCategory_1",
					"SPV_DiagListItem2Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_2", "093c3853-3407-70ab-dafb-accce5d1cb00", "Diagnostics 2", "Diagnostics 2")};
            return DataAttributes;
        }
        /// <summary>
        /// Failure _MI factory for item 2, using RemedyInformation_ENUM32 and the remedy label. Its
        /// label id string differs from the one shared by the item-1 _MI factories.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Failure_DiagListItem2Union_Local_MI_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Failure_DiagListItem2Union_Local_MI_DiagnosisDep),
                    "SPV_DiagItem2Timestamp_1",
                    "SPV_DiagItem2EventCategory_1",
					"SPV_DiagListItem2Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(RemedyInformation_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "RemedyInformation", "6fb75076-2e4f-2a09-3264-323615325378", "Remedy information", "Remedy information")};
            return DataAttributes;
        }
        /// <summary>
        /// Maintenance factory for item 2 and one of three item-2 factories. It uses
        /// DeviceStates_ENUM32 with the "Diagnostics 2" label and its own dependency class over the
        /// second entry's fields.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Maintenance_DiagListItem2Union_Local_Attrs()
        {
            var DataAttributes = new DataObjectDecoratorAttributeBase[]{
                new ConstantHelpLinkAttribute("SPV_DiagListItem2Union_1_1.html"),
                new DeviceReadableWritableAttribute(true, false),
                new DependencyAttribute(
                    typeof(Maintenance_DiagListItem2Union_Local_DiagnosisDep),
                    "SPV_DiagItem2Timestamp_1",
                    "SPV_DiagItem2EventCategory_1",
					"SPV_DiagListItem2Union_1")
                   ,
                new ConstantU32DefaultAttribute((uint)0UL),
                new ConstantEDDEnumeratedListAttribute(
                    typeof(DeviceStates_ENUM32))
                ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule))
                ,
			    new UserLevelValidityAttribute(UserLevelValidityAttribute.user_level_type.Advanced),
				new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX_2", "28514c68-514d-e21f-1310-bab4dfc5abe5", "Diagnostics 2", "Diagnostics 2")};
            return DataAttributes;
        }
        #endregion

        #endregion

        #region SPV_DiagItem2EventCategory_1

        /// <summary>
        /// 8-bit enumerated event category of the second entry. It is named as the middle source in
        /// each item-2 dependency, between the timestamp and the enumerated value.
        /// </summary>
        public EDDEnumerated8DataObject SPV_DiagItem2EventCategory_1;

        #endregion

		#endregion

	}

	#endregion

}
