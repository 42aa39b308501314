/*
 * Supplies fixed metadata for twelve HART burst-message parameters of the device model, split into
 * a set whose names end in _2 and a set ending in _3, as one part of the partial
 * DatasetParameterContainer. Each private static method builds and returns a new array of
 * decorator attributes: a HART communication configuration, a help page, a default, either a
 * numeric range or an enumeration list, a validation rule, in eleven cases a dependency, a dataset
 * affinity, a label and a user level. The one piece of shared state is the STD_LockingState_1
 * field, which every DependencyAttribute here names by string. The methods take no input and read
 * no instance state, so they can be called in any order and any number of times.
 */
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {

        /// <summary>
        /// Bit-enumerated 16-bit data object that eleven of the twelve attribute arrays below name
        /// as the source of their dependency. They name it only through the string
        /// "STD_LockingState_1", which the compiler does not check against this field. Renaming the
        /// field without changing those strings, or the reverse, breaks the link between them.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;

        #region Definition of local data objects of container HBM_BurstMinPeriod_2, Constant Data Data

        /// <summary>
        /// Builds the attributes of an unsigned 32-bit period value in milliseconds, labelled "Min.
        /// update period". The range 0 to 4294967295 is the full span of a uint, so the range
        /// attribute excludes nothing an unsigned 32-bit value can hold; U32MinMaxRule is the
        /// constraint attached to that range. The default of 1000 ms is below the 2000 ms default
        /// of HBM_BurstMaxPeriod_2_Attrs, so the two defaults start as a lower and an upper value.
        /// The affinity level 1 matches the other numeric parameters, not the enumerated ones,
        /// which use 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstMinPeriod_2_Attrs()
        {
            // A new array is created on each call, so a caller that changes an element of the
            // returned array does not affect what the next call returns. The second argument of
            // CommunicationConfigHARTAttribute is 1 in every method for a name ending in _2 and 2
            // in every method for a name ending in _3. The first argument is different in each of
            // the twelve methods, so a block copied to add a parameter needs its own value.
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1054, 1),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstMinPeriod_2_1.html"),
                           // Constant ConstantU32DefaultAttribute
                           new ConstantU32DefaultAttribute(1000),
                           // Constant ConstantRangeAttribute
                           new ConstantRangeAttribute(0, 4294967295),
                           // Constant ConstantUnitAttribute
                           new ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "5c7290a8-897e-283e-3462-807c160af028", "ms", "UNIT"),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (U32MinMaxRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstMinPeriod_2_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "MinUpdatePeriod", "b2e4e8f1-eff4-aba1-beb6-3f597e776d7c", "Min. update period", "no description available"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode6_2, Constant Data Data

        /// <summary>
        /// Builds the attributes of a one-byte code whose allowed values come from
        /// BurstVariables_ENUM8 and are checked by EDDEnumValidationRule. The default raw value is
        /// 250, which fits the byte range 0 to 255. The label index is one less than the number in
        /// the method name, so DeviceVariableCode6 is shown as "Burst variable 5". The help page
        /// name is the method name without "_Attrs", followed by "_1.html".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode6_2_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1059, 1),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode6_2_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(250),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode6_2_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_5", "1c274cf1-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 5", "Defines the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstMaxPeriod_2, Constant Data Data

        /// <summary>
        /// Counterpart of HBM_BurstMinPeriod_2_Attrs with a default of 2000 ms, the same full uint
        /// range and U32MinMaxRule. It is the only array in this document without a
        /// DependencyAttribute, so nothing built from it ties this value to STD_LockingState_1. Its
        /// unit attribute uses the same resource key and "ms" text as the minimum period but a
        /// different identifier string, so the two entries stay distinct. Adding a dependency here
        /// means adding a DependencyAttribute entry that names a dependency type and
        /// "STD_LockingState_1", in the same way as the sibling methods.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstMaxPeriod_2_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1055, 1),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstMaxPeriod_2_1.html"),
                           // Constant ConstantU32DefaultAttribute
                           new ConstantU32DefaultAttribute(2000),
                           // Constant ConstantRangeAttribute
                           new ConstantRangeAttribute(0, 4294967295),
                           // Constant ConstantUnitAttribute
                           new ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "667290a8-897e-283e-3462-807c160af020", "ms", "UNIT"),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (U32MinMaxRule)),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "MaxUpdatePeriod", "aaeee8f1-eff4-aba1-beb6-3f5976816d7c", "Max. update period", "no description available"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstCommand_2, Constant Data Data

        /// <summary>
        /// Builds the attributes of a one-byte command selector for the _2 set. Its values are
        /// listed by BurstCmdCodes_ENUM8, not BurstVariables_ENUM8, and are checked by
        /// EDDEnumValidationRule. The default raw value is 2. It has affinity level 3 and a
        /// two-argument UserLevelAttribute, as every enumerated parameter in this document does.
        /// Its dependency type HBM_BurstCommand_2_GlobalDep is tied to STD_LockingState_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstCommand_2_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1049, 1),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstCommand_2_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(2),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstCmdCodes_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstCommand_2_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstCommand_2", "c1eff2f6-00e9-5b06-4f62-557e887d5b71", "Burst command 2", "Define the HART Cmd to be send in the Burst Message"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode2_2, Constant Data Data

        /// <summary>
        /// Device-variable code of the _2 set, labelled "Burst variable 1", so DeviceVariableCode2
        /// maps to label index 1. Like the other codes with default 250, it uses
        /// BurstVariables_ENUM8 for its allowed values and EDDEnumValidationRule for the check. Its
        /// dependency type is HBM_BurstDeviceVariableCode2_2_GlobalDep, and it is tied to
        /// STD_LockingState_1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode2_2_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1051, 1),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode2_2_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(250),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode2_2_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_1", "1c234ced-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 1", "Definbes the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode5_3, Constant Data Data

        /// <summary>
        /// First device-variable code of the _3 set shown here, so the second argument of its HART
        /// configuration is 2. Its label is "Burst variable 4", one below the 5 in its name. Its
        /// default is 250 and its values come from BurstVariables_ENUM8. Only the communication
        /// values, help file, label resources and dependency type differ from the _2 codes.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode5_3_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1058, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode5_3_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(250),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode5_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_4", "1c264cf1-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 4", "Defines the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstControl_3, Constant Data Data

        /// <summary>
        /// Builds the attributes of a one-byte control value for the _3 set. Its allowed values
        /// come from BurstCtrlCodes_ENUM8 and are checked by EDDEnumValidationRule. The default raw
        /// value is 0, unlike the 250 of most variable codes. Its label is "Burst mode 3", and the
        /// label's description text is "Switch the Burst Mode ON/OFF".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstControl_3_Attrs()
        {
            // Like every enumerated array here, it carries no ConstantRangeAttribute. The
            // enumeration type alone bounds the value, unlike the period and trigger-level arrays,
            // which pair a range with a min/max rule.
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1048, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstControl_3_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(0),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstCtrlCodes_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstControl_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstMode_3", "b8e8f7cc-9c92-2907-4f62-557e887d6571", "Burst mode 3", "Switch the Burst Mode ON/OFF"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode8_3, Constant Data Data

        /// <summary>
        /// Device-variable code for the _3 set, labelled "Burst variable 7". Its structure is the
        /// same as the other BurstVariables_ENUM8 codes. Its dependency type is
        /// HBM_BurstDeviceVariableCode8_3_GlobalDep. The HART configuration arguments are 1061 and
        /// 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode8_3_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1061, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode8_3_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(250),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode8_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_7", "1c294cf4-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 7", "Defines the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode1_3, Constant Data Data

        /// <summary>
        /// Device-variable code shown as "Burst variable 0", the lowest label index in this
        /// document. It is one of only two enumerated parameters whose default raw value is 0, not
        /// 250. The other is HBM_BurstControl_3_Attrs. Changing this default changes the initial
        /// value of the first variable slot.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode1_3_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1050, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode1_3_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(0),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode1_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_0", "1c224ced-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 0", "Defines the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstTriggerLevel_3, Constant Data Data

        /// <summary>
        /// Builds the attributes of a floating-point level for the _3 set, the only float parameter
        /// in this document. The default 2.0e-38 lies inside the range 0.0 to 3.4e+38. The upper
        /// bound is just below float.MaxValue, about 3.4028e+38. FloatMinMaxRule is attached with
        /// an extra argument of 1.0e-5, which the U32 and enum constraints in this document do not
        /// have.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstTriggerLevel_3_Attrs()
        {
            // The display format "6.2f" uses printf-style notation: a field width of 6 with two
            // decimals. For example, 12.5 is shown as " 12.50" and 2.0e-38 as "  0.00". Its
            // affinity level is 1 and its UserLevelAttribute has one argument, the same as the two
            // period parameters.
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1057, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstTriggerLevel_3_1.html"),
                           // Constant ConstantFloatDefaultAttribute
                           new ConstantFloatDefaultAttribute((float)2.0e-38),
                           // Constant ConstantRangeAttribute
                           new ConstantRangeAttribute((float)0.0, (float)3.4e+38),
                           // Constant EDDEditDisplayFormatAttribute
                           new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (FloatMinMaxRule), (float)1.0e-5),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstTriggerLevel_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstTriggerLevel", "c9f100e2-0502-7da0-cbf7-98d0becdc688", "Burst trigger level", "no description available"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode4_3, Constant Data Data

        /// <summary>
        /// Device-variable code for the _3 set, labelled "Burst variable 3", so DeviceVariableCode4
        /// maps to label index 3. Its default raw value is 250. Its values come from
        /// BurstVariables_ENUM8 and are checked by EDDEnumValidationRule. The HART configuration
        /// arguments are 1053 and 2.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode4_3_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1053, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode4_3_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(250),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode4_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_3", "1c254cf0-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 3", "Definbes the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion


        #region Definition of local data objects of container HBM_BurstDeviceVariableCode7_3, Constant Data Data

        /// <summary>
        /// Last device-variable code in this part, labelled "Burst variable 6". Across the eight
        /// code methods, the label indices 0 to 7 each occur once, each one less than the number in
        /// the method name. The _3 set holds codes 1, 4, 5, 7 and 8, and the _2 set holds codes 2
        /// and 6.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] HBM_BurstDeviceVariableCode7_3_Attrs()
        {
            // Same attribute order as the other enumerated parameters: HART configuration, help
            // link, default, enumeration list, constraint, dependency, affinity, label, user
            // level.
            return new DataObjectDecoratorAttributeBase[]
                       {
                           // Constant HART communication attributes
                           new CommunicationConfigHARTAttribute(1060, 2),
 
                           // Constant ConstantHelpLinkAttribute
                           new ConstantHelpLinkAttribute("HBM_BurstDeviceVariableCode7_3_1.html"),
                           // Constant ConstantU8DefaultAttribute
                           new ConstantU8DefaultAttribute(250),
                           // Constant ConstantEDDEnumeratedListAttribute
                           new ConstantEDDEnumeratedListAttribute(typeof (BurstVariables_ENUM8)),
                           // Constant ConstraintAttribute
                           new ConstraintAttribute(typeof (EDDEnumValidationRule)),
                           // Constant DependencyAttribute
                           new DependencyAttribute(typeof (HBM_BurstDeviceVariableCode7_3_GlobalDep), "STD_LockingState_1"),
                           // Constant AffinityAttribute
                           new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                           // Constant LabelAttribute
                           new ConstantLabelAttribute("DeviceModelResources", "BurstVariable_6", "1c284cf3-f1be-a0b8-ccf5-98d9ecb5e8c9", "Burst variable 6", "Defines the DV Codes for the Burst Message, if the Cmd include DV"),
                           // Constant UserLevelAttribute
                           new UserLevelAttribute(1, 2),
                       }
                ;
        }

        #endregion

    }
}
