/*
 * Declares, for one part of the dataset container, six public EDD data object fields and a set of
 * static factories, each returning a fresh array of decorator attributes that describes one device
 * parameter. Each factory fills its array slot by slot with the parameter's HART communication
 * setting, its default, its enumeration or range, a validation rule, a resource label and a user
 * level, plus persistence, visibility or print markers where set. The overall-result and
 * external-flag factories come in numbered variants that differ only in the byte passed to the
 * HART setting and in the label identifier. Several factories name the public fields as plain
 * strings in a DependencyAttribute, linking each parameter to those fields through its own
 * dependency type.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using System;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    
    
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// 16-bit enumerated object whose name appears, as a string, in the dependency lists of the
        /// measured value, external device info and reference voltage factories, so those strings
        /// must match this field name exactly.
        /// </summary>
        public EDDEnumerated16DataObject HBT_VerificationMode_1;
        
        /// <summary>
        /// Named only in the measured value factory's dependency list.
        /// </summary>
        public EDDEnumerated16DataObject HBT_PerformVerification_1;
        
        /// <summary>
        /// Named in four of the five dependency lists in this file, all except the I/O result
        /// factory's.
        /// </summary>
        public EDDEnumerated16DataObject HBT_VerificationStatus_1;
        
        /// <summary>
        /// Named only in the I/O result factory's dependency list, the one list here with a single
        /// entry.
        /// </summary>
        public EDDEnumerated16DataObject HBT_VerificationOverallResult_1;
        
        /// <summary>
        /// 16-bit bit-enumerated object, named alongside the software option overview in every
        /// dependency list except the I/O result factory's.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;
        
        /// <summary>
        /// 32-bit bit-enumerated object, listed in the same four dependency lists as the locking
        /// state.
        /// </summary>
        public EDDBitEnumerated32DataObject STD_SWOptionActiveOverview_1;
        
        /// <summary>
        /// Builds eight attributes for an overall result variant, with HART values 911 and 3; the
        /// variants _5 to _8 keep 911 and pass 4 to 7, so the byte is the name's suffix minus one
        /// (for example, _4 gives 3).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_4_Attrs()
        {
            // The array length must equal the number of slots filled below: adding an attribute
            // without raising it throws IndexOutOfRangeException, and raising it without filling
            // the slot leaves a null entry.
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(911)), ((System.Byte)(3)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            // The same default 33161 is used by every overall result variant and by the I/O result
            // factory, all tied to VerificationResult_ENUM16.
            attrs[3] = new ConstantU16DefaultAttribute(((System.UInt16)(33161)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16));
            // The enum validation rule is paired with the enumerated list attribute one slot
            // above, as in every enumerated factory in this file.
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // Every variant shares the "OverallResult" resource key and fallback text; only the
            // identifier string differs between variants.
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-8ad6-7ed7bfd9bcfc", "Overall result", "no description available");
            attrs[7] = new UserLevelValidityAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Builds nine attributes for an external flags variant; unlike the overall result variants
        /// it starts with NotPersistentAttribute and uses HART value 996, with bytes 4 to 7 across
        /// _5 to _8 (suffix minus one, so _6 gives 5).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_5_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new DeviceReadableWritableAttribute(true, false);
            attrs[2] = new CommunicationConfigHARTAttribute(((System.Int16)(996)), ((System.Byte)(4)));
            attrs[3] = new ConstantHelpLinkAttribute("");
            // A zero default for a 32-bit bit enumeration means no flag bit is set initially.
            attrs[4] = new ConstantU32DefaultAttribute(((System.UInt32)(0)));
            attrs[5] = new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32));
            // Bit-enumerated lists are paired with the bit-enum rule, not the plain enum rule used
            // for 16-bit enumerations.
            attrs[6] = new ConstraintAttribute(typeof(EDDBitEnumValidationRule));
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-d905-0754-272022391b79", "External verification flags", "no description available");
            // These flag variants pass 1 to UserLevelValidityAttribute, while the overall result
            // variants pass 2.
            attrs[8] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _4 variant, with HART byte 4.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_5_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(911)), ((System.Byte)(4)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU16DefaultAttribute(((System.UInt16)(33161)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-8bd6-7ed7bfd9bcfc", "Overall result", "no description available");
            attrs[7] = new UserLevelValidityAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _5 flags variant, with HART byte 5.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_6_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new DeviceReadableWritableAttribute(true, false);
            attrs[2] = new CommunicationConfigHARTAttribute(((System.Int16)(996)), ((System.Byte)(5)));
            attrs[3] = new ConstantHelpLinkAttribute("");
            attrs[4] = new ConstantU32DefaultAttribute(((System.UInt32)(0)));
            attrs[5] = new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32));
            attrs[6] = new ConstraintAttribute(typeof(EDDBitEnumValidationRule));
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-da05-0754-272022391b79", "External verification flags", "no description available");
            attrs[8] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _4 variant, with HART byte 5.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_6_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(911)), ((System.Byte)(5)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU16DefaultAttribute(((System.UInt16)(33161)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-8cd6-7ed7bfd9bcfc", "Overall result", "no description available");
            attrs[7] = new UserLevelValidityAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _5 flags variant, with HART byte 6.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_7_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new DeviceReadableWritableAttribute(true, false);
            attrs[2] = new CommunicationConfigHARTAttribute(((System.Int16)(996)), ((System.Byte)(6)));
            attrs[3] = new ConstantHelpLinkAttribute("");
            attrs[4] = new ConstantU32DefaultAttribute(((System.UInt32)(0)));
            attrs[5] = new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32));
            attrs[6] = new ConstraintAttribute(typeof(EDDBitEnumValidationRule));
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-db05-0754-272022391b79", "External verification flags", "no description available");
            attrs[8] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _4 variant, with HART byte 6.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_7_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(911)), ((System.Byte)(6)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU16DefaultAttribute(((System.UInt16)(33161)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-8dd6-7ed7bfd9bcfc", "Overall result", "no description available");
            attrs[7] = new UserLevelValidityAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _5 flags variant, with HART byte 7.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_8_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new DeviceReadableWritableAttribute(true, false);
            attrs[2] = new CommunicationConfigHARTAttribute(((System.Int16)(996)), ((System.Byte)(7)));
            attrs[3] = new ConstantHelpLinkAttribute("");
            attrs[4] = new ConstantU32DefaultAttribute(((System.UInt32)(0)));
            attrs[5] = new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32));
            attrs[6] = new ConstraintAttribute(typeof(EDDBitEnumValidationRule));
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-dc05-0754-272022391b79", "External verification flags", "no description available");
            attrs[8] = new UserLevelValidityAttribute(1);
            return attrs;
        }
        
        /// <summary>
        /// Same layout as the _4 variant, with HART byte 7; this is the last variant in the series.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_8_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(911)), ((System.Byte)(7)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantU16DefaultAttribute(((System.UInt16)(33161)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-8ed6-7ed7bfd9bcfc", "Overall result", "no description available");
            attrs[7] = new UserLevelValidityAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Builds twelve attributes for a float value; the default, range and unit use the Dynamic
        /// attribute types here, while the reference voltage factory uses Constant ones.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBT_MeasuredValueOut_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[12];
            attrs[0] = new NotPersistentAttribute();
            // Uses the single-argument HART setting, with no byte, as do the other non-variant
            // factories below.
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(1040)));
            attrs[2] = new NotVisibleAttribute();
            attrs[3] = new ConstantHelpLinkAttribute("HBT_MeasuredValueOut_1_1.html");
            attrs[4] = new DynamicFloatDefaultAttribute(((System.Single)(0)));
            // The range spans the whole single-precision domain, so this attribute limits no
            // finite float.
            attrs[5] = new DynamicRangeAttribute(float.MinValue, float.MaxValue);
            // A printf-style format with width 6 and four decimals, so the default 0 shows as
            // "0.0000".
            attrs[6] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            // The rule type receives an extra single-precision argument, 1E-05, the same as in the
            // reference voltage factory.
            attrs[7] = new ConstraintAttribute(typeof(FloatMinMaxRule), ((System.Single)(1E-05f)));
            attrs[8] = new DynamicUnitAttribute("DeviceModelResources", "_unit", "83a79aab-9473-1852-8ba4-7970270c254b", "unit", "UNIT");
            // Five field names passed as strings; the compiler does not check them, so renaming
            // one of the public fields above leaves this entry stale.
            attrs[9] = new DependencyAttribute(typeof(HBT_MeasuredValueOut_1_GlobalDep), new String[] {
                        "HBT_PerformVerification_1",
                        "STD_LockingState_1",
                        "STD_SWOptionActiveOverview_1",
                        "HBT_VerificationMode_1",
                        "HBT_VerificationStatus_1"});
            attrs[10] = new ConstantLabelAttribute("DeviceModelResources", "MeasuredValueX", "bdeeeced-fdf1-908f-e1f9-a22d63567e92", "Measured values", "Measured value (external verification)");
            // The only factory here that passes two values to UserLevelAttribute; the others pass
            // one.
            attrs[11] = new UserLevelAttribute(1, 2);
            return attrs;
        }
        
        /// <summary>
        /// Builds eleven attributes for a string parameter that is not persisted, hidden, and
        /// checked against a length pattern.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBT_ExternalDeviceInfo_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(990)));
            attrs[2] = new NotVisibleAttribute();
            attrs[3] = new ConstantHelpLinkAttribute("HBT_ExternalDeviceInfo_1_1.html");
            // The default is a run of spaces that fits within the size and pattern limits set
            // below.
            attrs[4] = new ConstantStringDefaultAttribute("                                ");
            // Accepts zero to 32 characters: an empty string passes, while a 33-character string
            // fails the match rule in the next slot.
            attrs[5] = new ConstantStringValidationRegexAttribute("^.{0,32}$");
            attrs[6] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
            // The size of 32 matches the upper bound in the pattern above; changing one without
            // the other would let the two limits disagree.
            attrs[7] = new EDDStringSizeAttribute(32);
            // Depends on four fields, the same set as the reference voltage factory.
            attrs[8] = new DependencyAttribute(typeof(HBT_ExternalDeviceInfo_1_GlobalDep), new String[] {
                        "STD_LockingState_1",
                        "STD_SWOptionActiveOverview_1",
                        "HBT_VerificationMode_1",
                        "HBT_VerificationStatus_1"});
            attrs[9] = new ConstantLabelAttribute("DeviceModelResources", "ExternalDeviceInformation", "2e683b60-865a-09eb-a505-b2e1db75e3d8", "External device information ", "no description available");
            attrs[10] = new UserLevelAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Builds ten attributes for an I/O result that reuses the overall result's enumeration,
        /// default and validity level, but uses HART value 951 and is hidden.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBT_VerificationInputOutputResult_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(951)));
            attrs[2] = new NotVisibleAttribute();
            attrs[3] = new ConstantHelpLinkAttribute("HBT_VerificationInputOutputResult_1_1.html");
            attrs[4] = new ConstantU16DefaultAttribute(((System.UInt16)(33161)));
            attrs[5] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16));
            attrs[6] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // Depends only on the overall result field, so the framework relates this result to
            // that one value alone.
            attrs[7] = new DependencyAttribute(typeof(HBT_VerificationInputOutputResult_1_GlobalDep), new String[] {
                        "HBT_VerificationOverallResult_1"});
            attrs[8] = new ConstantLabelAttribute("DeviceModelResources", "IOModule", "292efd04-1201-87a1-98f4-b19ad7e2de13", "I/O module", "no description available");
            attrs[9] = new UserLevelValidityAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Builds ten attributes for a non-persistent, hidden enumerated parameter with HART value
        /// 991 and default 1498 from VerificationMode_ENUM16.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBT_VerificationMode_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(991)));
            attrs[2] = new NotVisibleAttribute();
            attrs[3] = new ConstantHelpLinkAttribute("HBT_VerificationMode_1_1.html");
            attrs[4] = new ConstantU16DefaultAttribute(((System.UInt16)(1498)));
            attrs[5] = new ConstantEDDEnumeratedListAttribute(typeof(VerificationMode_ENUM16));
            attrs[6] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // Lists three fields; HBT_VerificationMode_1 itself is not among them, although it
            // appears in the lists of three other factories here.
            attrs[7] = new DependencyAttribute(typeof(HBT_VerificationMode_1_GlobalDep), new String[] {
                        "STD_LockingState_1",
                        "STD_SWOptionActiveOverview_1",
                        "HBT_VerificationStatus_1"});
            attrs[8] = new ConstantLabelAttribute("DeviceModelResources", "VerificationMode", "b1dc02f3-fd09-80b2-c9d2-c291d9556f9a", "Verification mode", "no description available");
            attrs[9] = new UserLevelAttribute(2);
            return attrs;
        }
        
        /// <summary>
        /// Builds twelve attributes for a float parameter marked NotPrintable rather than
        /// NotPersistent, with a constant 2.5 default and a fixed volt unit.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBT_ExternalReference2Actual_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[12];
            attrs[0] = new NotPrintableAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((System.Int16)(993)));
            attrs[2] = new NotVisibleAttribute();
            attrs[3] = new ConstantHelpLinkAttribute("");
            attrs[4] = new ConstantFloatDefaultAttribute(((System.Single)(2.5f)));
            // The bounds of plus or minus 3E+38 are a little narrower than float.MaxValue (about
            // 3.4E+38), so a float such as 3.2E+38 falls outside this range.
            attrs[5] = new ConstantRangeAttribute(((System.Single)(-3E+38f)), ((System.Single)(3E+38f)));
            attrs[6] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            // The unit is fixed, unlike the measured value factory's dynamic unit.
            attrs[7] = new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "c6d3c1fb-db81-2954-656b-484c6b7c8781", "V", "UNIT");
            attrs[8] = new ConstraintAttribute(typeof(FloatMinMaxRule), ((System.Single)(1E-05f)));
            // Same four dependency names as the external device info factory.
            attrs[9] = new DependencyAttribute(typeof(HBT_ExternalReference2Actual_1_GlobalDep), new String[] {
                        "STD_LockingState_1",
                        "STD_SWOptionActiveOverview_1",
                        "HBT_VerificationMode_1",
                        "HBT_VerificationStatus_1"});
            attrs[10] = new ConstantLabelAttribute("DeviceModelResources", "ExternalReferenceVoltageX_2", "0d603b2c-5636-0b1d-376a-180a2a094f3b", "External reference voltage 2", "no description available");
            // Passes 5 to UserLevelAttribute, the highest level used in this file.
            attrs[11] = new UserLevelAttribute(5);
            return attrs;
        }
    }
}
