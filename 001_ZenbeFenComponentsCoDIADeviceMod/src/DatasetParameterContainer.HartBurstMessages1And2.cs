/*
 * Static factory methods that each build the decorator attributes describing one burst-message
 * parameter: a HART communication config number, a help page, a default value, a value range or
 * enumeration list, a validation rule type, a dataset affinity and a localized label with its
 * resource key, id and fallback text. Every method returns a newly allocated array on each call,
 * so no caller shares or can change another caller's attribute instances. All but the max-period
 * method add a DependencyAttribute that names the STD_LockingState_1 field by string, tying those
 * parameters to that locking-state object. Every DatasetAffinityAttribute reuses the same static
 * dataset name, while its number is 1 for max period, trigger level and trigger mode and 3 for all
 * the others.
 */
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.BasicDataTypes;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Frameworks.DeviceApplicationModules.EDDObjects.Interfaces;
using CoDIA.Frameworks.DeviceApplicationModules.EDDObjectFramework;
using CoDIA.ExtensionHelpers.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects;





namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    ///<summary>
    ///Creates a dataset parameter container. 
    ///</summary>
    public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
    {
        /// <summary>STD_LockingState_1</summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDBitEnumerated16DataObject STD_LockingState_1;
        
        /// <summary>
        /// Shared dataset name passed to every DatasetAffinityAttribute below, so editing this one
        /// value moves all of these parameters to another dataset at once; being static readonly,
        /// it is set before any of the static methods here can read it.
        /// </summary>
        private static readonly string _String_UpDownloadDatasetParameter = @"BurstMessageDescription";  //default DatasetAffinity

#region Decorator functions

        /// <summary>
        /// Max-period parameter, an unsigned 32-bit value in milliseconds with a default of 2000
        /// ms; it is the only method here without a DependencyAttribute, so it is not linked to
        /// STD_LockingState_1.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstMaxPeriod_1_Attrs()
        {
            // The range 0u to 4294967295u spans every UInt32 value, so the bounds handed to
            // U32MinMaxRule exclude no value of this type; unlike the one-argument HART attributes
            // elsewhere, this one passes only 1055.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1055) ,
                new ConstantHelpLinkAttribute("HBM_BurstMaxPeriod_1_1.html") ,
                new ConstantU32DefaultAttribute(2000u) ,
                new ConstantRangeAttribute(0u, 4294967295u) ,
                new ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "667290a8-897e-283e-3362-807c160af020" , "ms" , "UNIT" ) ,
                new ConstraintAttribute(typeof(U32MinMaxRule)) ,
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "MaxUpdatePeriod", "aaeee8f1-eff4-aba1-beb5-3f5976816d7c" , "Max. update period" , "no description available" ) ,
                new UserLevelAttribute(1)
            };
        }

        /// <summary>
        /// Burst-command parameter, an 8-bit enumeration taken from BurstCmdCodes_ENUM8 with a
        /// default of 2, checked by EDDEnumValidationRule; its label text is "Burst command 1" and
        /// its user level is given as (1, 2).
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstCommand_1_Attrs()
        {
            // A fresh array per call; the dependency type HBM_BurstCommand_1_GlobalDep is paired
            // with the field name "STD_LockingState_1" as a string, so renaming that field without
            // changing this string breaks the link.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1049) ,
                new ConstantHelpLinkAttribute("HBM_BurstCommand_1_1.html") ,
                new ConstantU8DefaultAttribute(2) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstCmdCodes_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstCommand_1_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstCommand_1", "c1eff2f6-00e9-5a05-4f62-557e887d5b71" , "Burst command 1" , "Define the HART Cmd to be send in the Burst Message" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Device-variable code 2 of the first message, shown as "Burst variable 1": in these
        /// methods the label index is the code number minus one, so Code1 is variable 0 and Code8
        /// is variable 7.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode2_1_Attrs()
        {
            // Default 250 is stored as an 8-bit value from the BurstVariables_ENUM8 list;
            // EDDEnumValidationRule is declared as its constraint.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1051) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode2_1_1.html") ,
                new ConstantU8DefaultAttribute(250) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode2_1_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_1", "1c234cec-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 1" , "Definbes the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Device-variable code 5 of the second message, labelled "Burst variable 4" (5 minus 1),
        /// default 250, enumerated from BurstVariables_ENUM8.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode5_2_Attrs()
        {
            // This HART attribute gets a second argument of 1, like every other method here whose
            // name ends in _2, while the _1 methods pass only the config number.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1058, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode5_2_1.html") ,
                new ConstantU8DefaultAttribute(250) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode5_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_4", "1c264cf0-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 4" , "Defines the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Burst-control parameter of the second message, an 8-bit value from BurstCtrlCodes_ENUM8
        /// with default 0, labelled "Burst mode 2".
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstControl_2_Attrs()
        {
            // Same attribute pattern as the other enumerated parameters: enum list,
            // EDDEnumValidationRule, dependency on STD_LockingState_1, dataset affinity 3 and user
            // level (1, 2).
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1048, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstControl_2_1.html") ,
                new ConstantU8DefaultAttribute(0) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstCtrlCodes_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstControl_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstMode_2", "b8e8f7cb-9c92-2906-4f62-557e887d6571" , "Burst mode 2" , "Switch the Burst Mode ON/OFF" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Device-variable code 8 of the second message, labelled "Burst variable 7", the highest
        /// label index among these methods, with default 250.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode8_2_Attrs()
        {
            // Config number 1061 with second argument 1; the label id differs from its sibling
            // variable codes only in a few leading hex digits, so copying this block for a new
            // parameter needs a new id.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1061, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode8_2_1.html") ,
                new ConstantU8DefaultAttribute(250) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode8_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_7", "1c294cf3-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 7" , "Defines the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Device-variable code 1 of the second message, labelled "Burst variable 0"; it is the
        /// only variable-code method here whose default is 0 instead of 250.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode1_2_Attrs()
        {
            // Apart from the default, the config number 1050 and the label key, this array matches
            // the other variable-code methods attribute for attribute.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1050, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode1_2_1.html") ,
                new ConstantU8DefaultAttribute(0) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode1_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_0", "1c224cec-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 0" , "Defines the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Trigger-level parameter, a float rather than an enumeration, with dataset affinity 1 and
        /// a single user level of 1 like the trigger mode and max period.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstTriggerLevel_2_Attrs()
        {
            // The default 2E-38f lies inside the declared range 0.0f to 3.4E+38f; FloatMinMaxRule
            // is given an extra argument of 1E-05f, and the value is formatted with the EDD
            // display string "6.2f".
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1057, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstTriggerLevel_2_1.html") ,
                new ConstantFloatDefaultAttribute(2E-38f) ,
                new ConstantRangeAttribute(0.0f, 3.4E+38f) ,
                new ConstantEDDEditDisplayFormatAttribute("6.2f") ,
                new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f) ,
                new DependencyAttribute(typeof(HBM_BurstTriggerLevel_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstTriggerLevel", "c9f100e2-0502-7da0-cbf7-98d0bdcdc688" , "Burst trigger level" , "no description available" ) ,
                new UserLevelAttribute(1)
            };
        }

        /// <summary>
        /// Device-variable code 4 of the second message, labelled "Burst variable 3", default 250,
        /// config number 1053.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode4_2_Attrs()
        {
            // Built the same way as the other variable-code arrays, so a change to one of them
            // (for example a new user level) has to be repeated in each method by hand.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1053, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode4_2_1.html") ,
                new ConstantU8DefaultAttribute(250) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode4_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_3", "1c254cef-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 3" , "Definbes the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Device-variable code 7 of the second message, labelled "Burst variable 6", default 250,
        /// config number 1060.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode7_2_Attrs()
        {
            // Each call allocates new attribute objects, including a new DependencyAttribute for
            // HBM_BurstDeviceVariableCode7_2_GlobalDep.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1060, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode7_2_1.html") ,
                new ConstantU8DefaultAttribute(250) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode7_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_6", "1c284cf2-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 6" , "Defines the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Trigger-mode parameter of the second message, an 8-bit value from BurstTriggerMode_ENUM8
        /// with default 0; it uses dataset affinity 1 and user level 1, unlike the other enumerated
        /// parameters, which use 3 and (1, 2).
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstTriggerMode_2_Attrs()
        {
            // It still carries a DependencyAttribute on STD_LockingState_1, the same as the
            // trigger level next to it.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1056, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstTriggerMode_2_1.html") ,
                new ConstantU8DefaultAttribute(0) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstTriggerMode_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstTriggerMode_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstTriggerMode", "caf2df01-fb00-7ea8-c6d2-aea2d94b8d85" , "Burst trigger mode" , "no description available" ) ,
                new UserLevelAttribute(1)
            };
        }

        /// <summary>
        /// Device-variable code 3 of the second message, labelled "Burst variable 2", default 250,
        /// config number 1052.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode3_2_Attrs()
        {
            // This is the last factory in this part of the class; its label key "BurstVariable_2"
            // follows the same code-minus-one rule as the other variable-code labels.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]{
                new CommunicationConfigHARTAttribute(1052, 1) ,
                new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode3_2_1.html") ,
                new ConstantU8DefaultAttribute(250) ,
                new ConstantEDDEnumeratedListAttribute(typeof(BurstVariables_ENUM8)) ,
                new ConstraintAttribute(typeof(EDDEnumValidationRule)) ,
                new DependencyAttribute(typeof(HBM_BurstDeviceVariableCode3_2_GlobalDep), "STD_LockingState_1") ,
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter) ,
                new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_2", "1c244cee-f1be-a0b8-ccf5-98d9ecb5e8c9" , "Burst variable 2" , "Definbes the DV Codes for the Burst Message, if the Cmd include DV" ) ,
                new UserLevelAttribute(1, 2)
            };
        }
#endregion Decorator functions
    }
}
