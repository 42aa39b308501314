/*
 * Declares part of a HART device model's parameter container: six public data-object fields and
 * private static methods, each of which builds a new array of decorator attributes describing one
 * parameter. The attributes give a parameter its HART communication number, help link, default,
 * range or enumeration list, validation rule, label resources and user level. Every HO method
 * names STD_LockingState_1 in a DependencyAttribute, and some list other fields in a
 * RefreshParametersAttribute. The MIDHBTR methods describe repeated instances of two result
 * parameters, told apart by an index passed with the communication number. Being private static,
 * these methods can be reached only from within the class or through reflection.
 */
using System.Resources;
using System.Security.Principal;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.EDDDataTypes;
using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B { /// <summary>
    /// Container class for DatasetParameterContainer.
    /// </summary>
    public partial class DatasetParameterContainer : DataObjectContainerBase {
        
        #region dataobjects
        
        /// <summary>
        /// HO_TVSelector_1_Attrs names this field first in its RefreshParametersAttribute, ahead of
        /// the selector itself. Renaming it means updating that string, since the link is by name
        /// only.
        /// </summary>
        public EDDU8DataObject HO_TvAssign_1;
        
        /// <summary>
        /// HO_SVSelector_1_Attrs names this field in its RefreshParametersAttribute in the same
        /// way, so the SV assignment is tied to the SV selector by this string.
        /// </summary>
        public EDDU8DataObject HO_SvAssign_1;
        
        /// <summary>
        /// HO_SVSelector_1_Attrs describes this field: a 16-bit value checked by
        /// EDDEnumValidationRule against DeviceVariables_ENUM16, with default 33436 and HART number
        /// 380.
        /// </summary>
        public EDDEnumerated16DataObject HO_SVSelector_1;
        
        /// <summary>
        /// HO_TVSelector_1_Attrs describes this field. It shares the SV selector's enumeration list
        /// and rule but uses default 33435 and HART number 381, each one off from the SV values.
        /// </summary>
        public EDDEnumerated16DataObject HO_TVSelector_1;
        
        /// <summary>
        /// Every HO attribute method here passes this field's name to its DependencyAttribute. It
        /// is therefore the one parameter they all depend on, and renaming it requires changing all
        /// seven strings.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;
        
        /// <summary>
        /// HO_LongTag_1_Attrs lists this field in its RefreshParametersAttribute, so it is linked
        /// to the long tag parameter by name.
        /// </summary>
        public EDDStringASCIIDataObject STD_ENPDeviceTag_1;
        #endregion
        
        #region AttributeMethods
        
        /// <summary>
        /// Describes an unsigned 32-bit value limited to 0..16777215, enforced by U32MinMaxRule.
        /// 16777215 is 2^24 − 1, the largest value three bytes hold, which matches the three-byte
        /// wording in the label. It has no default attribute, unlike most methods here.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_FinalAssemblyNumber_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(354),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantRangeAttribute(((uint)(0)), ((uint)(16777215))),
                    new ConstraintAttribute(typeof(U32MinMaxRule)),
                    new DependencyAttribute(typeof(HO_FinalAssemblyNumber_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(1, DatasetParameterContainer._String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "FinalAssemblyNumber", "275bf2f5-da13-8bbb-dccb-d8f0b1a8b1da", "Final assembly number", "UINT32 representing a 3 byte hex string."),
                    new UserLevelAttribute(1, 2)};
            // A new array is built on each call, so one caller's changes to the returned array
            // don't reach another caller's.
            return attributes;
        }
        
        /// <summary>
        /// Describes a byte parameter whose range 0..255 covers every byte value, so U8MinMaxRule
        /// cannot reject any value the type holds. The default is 17, and the edit and display
        /// formats use the same "#x" string. It is the only HO method without a
        /// DatasetAffinityAttribute and uses user level (1, 4) rather than (1, 2).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_VendorID_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(373),
                    new ConstantHelpLinkAttribute("HO_VendorID_1_1.html"),
                    new ConstantU8DefaultAttribute(((byte)(17))),
                    new ConstantRangeAttribute(((byte)(0)), ((byte)(255))),
                    new ConstantEDDEditFormatAttribute("#x"),
                    new ConstantEDDDisplayFormatAttribute("#x"),
                    new ConstraintAttribute(typeof(U8MinMaxRule)),
                    new DependencyAttribute(typeof(HO_VendorID_1_GlobalDep), "STD_LockingState_1"),
                    new ConstantLabelAttribute("DeviceModelResources", "ManufacturerID", "72b85586-7a87-3856-6878-66797c777b7a", "Manufacturer ID", "Vendor Identifier e.g. Northwind Instruments"),
                    new UserLevelAttribute(1, 4)};
            return attributes;
        }
        
        /// <summary>
        /// The SV selector carries a RefreshParametersAttribute naming HO_SvAssign_1 and its own
        /// field. It also has a dataset affinity of 3 with the class's
        /// _String_UpDownloadDatasetParameter member, the same first argument used by the TV
        /// selector and event category.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_SVSelector_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(380),
                    new ConstantHelpLinkAttribute("HO_SVSelector_1_1.html"),
                    new ConstantU16DefaultAttribute(((ushort)(33436))),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceVariables_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_SVSelector_1_GlobalDep), "STD_LockingState_1"),
                    new RefreshParametersAttribute("HO_SvAssign_1", "HO_SVSelector_1"),
                    new DatasetAffinityAttribute(3, DatasetParameterContainer._String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "AssignSV", "59849686-5e85-0b54-757d-5b585b580922", "Assign SV", "no description available"),
                    new UserLevelAttribute(1, 2)};
            return attributes;
        }
        
        /// <summary>
        /// The range 0..63 keeps the address within six bits (63 = 2^6 − 1). For example, 64 falls
        /// outside ConstantRangeAttribute and is rejected by U8MinMaxRule. No default is given.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_PollingAddress_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(359),
                    new ConstantHelpLinkAttribute("HO_PollingAddress_1_1.html"),
                    new ConstantRangeAttribute(((byte)(0)), ((byte)(63))),
                    new ConstraintAttribute(typeof(U8MinMaxRule)),
                    new DependencyAttribute(typeof(HO_PollingAddress_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(1, DatasetParameterContainer._String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "HARTAddress", "8aebed0d-0699-3d40-3370-55446153538a", "HART address", "short address of the device for device identification on the HART bus"),
                    new UserLevelAttribute(1, 2)};
            return attributes;
        }
        
        /// <summary>
        /// The value is validated against DiagEventCategory_ENUM16 with default 192. The label key
        /// and text carry the number 531, while the HART communication number is 1012, so the two
        /// numbers are independent.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_EventCategoryEPDNotAdjusted_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(1012),
                    new ConstantHelpLinkAttribute("HO_EventCategoryEPDNotAdjusted_1_1.html"),
                    new ConstantU16DefaultAttribute(((ushort)(192))),
                    new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_EventCategoryEPDNotAdjusted_1_GlobalDep), "STD_LockingState_1"),
                    new DatasetAffinityAttribute(3, DatasetParameterContainer._String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_531", "345e6374-5730-a3a9-edb9-f1e495cfc5fa", "Event category 531", "no description available"),
                    new UserLevelAttribute(1, 2)};
            return attributes;
        }
        
        /// <summary>
        /// Mirrors HO_SVSelector_1_Attrs field for field, differing only in HART number, default,
        /// refresh targets and label. A change to one selector's rule or list should normally be
        /// made to both.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_TVSelector_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(381),
                    new ConstantHelpLinkAttribute("HO_TVSelector_1_1.html"),
                    new ConstantU16DefaultAttribute(((ushort)(33435))),
                    new ConstantEDDEnumeratedListAttribute(typeof(DeviceVariables_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new DependencyAttribute(typeof(HO_TVSelector_1_GlobalDep), "STD_LockingState_1"),
                    new RefreshParametersAttribute("HO_TvAssign_1", "HO_TVSelector_1"),
                    new DatasetAffinityAttribute(3, DatasetParameterContainer._String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "TVAssign", "59849686-5e85-1e37-4388-67536f700922", "Assign TV", "no description available"),
                    new UserLevelAttribute(1, 2)};
            return attributes;
        }
        
        /// <summary>
        /// The regex ^.{0,32}$ accepts zero to 32 characters. A 33-character tag fails
        /// StringRegexValidationMatchRule, and because '.' does not match a newline in .NET by
        /// default, a tag containing one fails too. EDDStringSizeAttribute(32) states the same
        /// limit, so the two must change together. It is the only method here that adds a
        /// ConstantHelpAttribute beside its label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HO_LongTag_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new CommunicationConfigHARTAttribute(355),
                    new ConstantHelpLinkAttribute("HO_LongTag_1_1.html"),
                    new ConstantStringDefaultAttribute("Promag"),
                    new ConstantStringValidationRegexAttribute("^.{0,32}$"),
                    new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                    new EDDStringSizeAttribute(32),
                    new DependencyAttribute(typeof(HO_LongTag_1_GlobalDep), "STD_LockingState_1"),
                    new RefreshParametersAttribute("STD_ENPDeviceTag_1"),
                    new DatasetAffinityAttribute(1, DatasetParameterContainer._String_UpDownloadDatasetParameter),
                    new ConstantLabelAttribute("DeviceModelResources", "DeviceTag", "4446836b-929c-3344-6761-6e6c0ae90526", "Device tag", "A 32 byte tag to identify the device within a system"),
                    new ConstantHelpAttribute("DeviceModelResources", "DeviceTag_TT", "12787297-9678-3456-4391-735d4b4b0b1e", "Enter tag for measuring point", "A 32 byte tag to identify the device within a system"),
                    new UserLevelAttribute(1, 2)};
            // Returns the twelve attributes in the order built above.
            return attributes;
        }
        
        /// <summary>
        /// First of four ExternVerificationFlags instances: a 32-bit bit-enumeration with default
        /// 0, checked by EDDBitEnumValidationRule and marked NotPersistentAttribute. This instance
        /// passes only 996 to CommunicationConfigHARTAttribute. Instances 2, 3 and 4 pass 996 with
        /// 1, 2 and 3, so the extra argument is the suffix minus one.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new NotPersistentAttribute(),
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(996),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU32DefaultAttribute(((uint)(0))),
                    new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32)),
                    new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-d505-0754-272022391b79", "External verification flags", "no description available"),
                    new UserLevelValidityAttribute(1)};
            return attributes;
        }
        
        /// <summary>
        /// First OverallResult instance. Unlike the flags, it has no NotPersistentAttribute, uses
        /// UserLevelValidityAttribute(2) rather than 1, and is a 16-bit enumeration over
        /// VerificationResult_ENUM16 with default 33161 and HART number 911.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(911),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU16DefaultAttribute(((ushort)(33161))),
                    new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-87d6-7ed7bfd9bcfc", "Overall result", "no description available"),
                    new UserLevelValidityAttribute(2)};
            return attributes;
        }
        
        /// <summary>
        /// Matches MIDHBTR_ExternVerificationFlags_1_Attrs except for the index 1 passed after 996
        /// and a different label GUID. The same resource key "ExternalVerificationFlags" is reused,
        /// so every instance shows the same label text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_2_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new NotPersistentAttribute(),
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(996, 1),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU32DefaultAttribute(((uint)(0))),
                    new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32)),
                    new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-d605-0754-272022391b79", "External verification flags", "no description available"),
                    new UserLevelValidityAttribute(1)};
            return attributes;
        }
        
        /// <summary>
        /// Second OverallResult instance, identical to the first except for index 1 after 911 and
        /// its label GUID.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_2_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(911, 1),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU16DefaultAttribute(((ushort)(33161))),
                    new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-88d6-7ed7bfd9bcfc", "Overall result", "no description available"),
                    new UserLevelValidityAttribute(2)};
            return attributes;
        }
        
        /// <summary>
        /// Third flags instance, passing index 2 after 996. All other attributes equal those of
        /// instances 1 and 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_3_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new NotPersistentAttribute(),
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(996, 2),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU32DefaultAttribute(((uint)(0))),
                    new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32)),
                    new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-d705-0754-272022391b79", "External verification flags", "no description available"),
                    new UserLevelValidityAttribute(1)};
            return attributes;
        }
        
        /// <summary>
        /// Third OverallResult instance, passing index 2 after 911. The flags and results use the
        /// same index for the same suffix.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_VerificationOverallResult_3_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(911, 2),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU16DefaultAttribute(((ushort)(33161))),
                    new ConstantEDDEnumeratedListAttribute(typeof(VerificationResult_ENUM16)),
                    new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "OverallResult", "30235577-7b60-2ca3-89d6-7ed7bfd9bcfc", "Overall result", "no description available"),
                    new UserLevelValidityAttribute(2)};
            return attributes;
        }
        
        /// <summary>
        /// Fourth flags instance, passing index 3 after 996. Adding another instance follows the
        /// same pattern: suffix 5 would pass index 4 and need its own label GUID.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MIDHBTR_ExternVerificationFlags_4_Attrs() {
            DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[] {
                    new NotPersistentAttribute(),
                    new DeviceReadableWritableAttribute(true, false),
                    new CommunicationConfigHARTAttribute(996, 3),
                    new ConstantHelpLinkAttribute(""),
                    new ConstantU32DefaultAttribute(((uint)(0))),
                    new ConstantEDDBitEnumeratedListAttribute(typeof(ExternVerificationFlags_BIT_ENUM32)),
                    new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                    new ConstantLabelAttribute("DeviceModelResources", "ExternalVerificationFlags", "694c6a66-5d54-d805-0754-272022391b79", "External verification flags", "no description available"),
                    new UserLevelValidityAttribute(1)};
            // Returns the nine attributes for the fourth flags instance.
            return attributes;
        }
        #endregion
    }
}
