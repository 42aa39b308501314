/*
 * Builds the decorator attributes that the data-object framework attaches to fourteen device
 * parameters, with one private static factory per parameter. Each factory returns a new array of
 * attribute objects on every call. Every factory sets a HART communication number, a help link, a
 * validation rule and a user level; other attributes such as defaults, ranges, units, labels and
 * display formats appear only where a parameter needs them. Nine factories name the public field
 * STD_LockingState_1 in a DependencyAttribute, and one of those also names SU_Temperature_1. The
 * five factories that start with DeviceReadableWritableAttribute(true, false) end with
 * UserLevelValidityAttribute and declare no dependency.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    
    
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {

        /// <summary>
        /// Generated member variable for instance-specific variable STD_LockingState_1.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;
        

        /// <summary>
        /// Generated member variable for instance-specific variable SU_Temperature_1.
        /// </summary>
        public EDDEnumerated16DataObject SU_Temperature_1;
        

        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_ConductivityN_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ConductivityN_1_Attrs()
        {
            // The array length must equal the number of slots filled below, eight here. Adding an
            // attribute without raising the length throws IndexOutOfRangeException, and raising it
            // without filling the new slot leaves a null entry in the returned array. A fresh
            // array and fresh attribute objects are built on each call, so no two callers share
            // instances through this method.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[8];
            // Like the other validity-level factories, this one passes (true, false) here, and the
            // locking-state field is not named as a dependency anywhere in this array.
            result[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            // Each factory in this file passes a different short here (864, 820, 699, 843 and so
            // on), so copying a factory to add a parameter needs a new value, or two parameters
            // end up with the same number.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(864)));
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // "6.4f" uses printf-style width and precision: at least six characters with four
            // decimals, so 1.5 is shown as "1.5000".
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
            // Every float parameter in this file pairs FloatMinMaxRule with the same 0.00001F
            // argument. The byte, ushort and enumerated parameters use U8MinMaxRule, U16MinMaxRule
            // or EDDEnumValidationRule with no extra argument.
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            // Every label and unit here uses the same "DeviceModelResources" resource name. For
            // the "UniversalFiller_" keys, the fourth string is the key with that prefix removed,
            // as "Conductivity N" is here.
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Conductivity N", "41497d40-7f85-a9ed-8ade-79e3e8d4f3f7", "Conductivity N", "Testpoint for conductivity analysis function");
            // The single-byte validity form, not UserLevelAttribute, closes each of the five
            // factories that open with DeviceReadableWritableAttribute.
            result[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_OffsetLowElectrode2_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_OffsetLowElectrode2_1_Attrs()
        {
            // There are ten slots because this float parameter adds a constant range, a volt unit
            // and a locking-state dependency to the common set.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[10];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(820)));
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // The bounds ±3E+38 are slightly narrower than float.MaxValue (about 3.4028E+38) and
            // narrower than the ±3.4E+38 that MID_ElecTempMax_1_ and MID_ZeroPoint_1_ use.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-3E+38F, 3E+38F);
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
            // This is a constant unit with display text "V". Compare the dynamic unit used by
            // MID_ElecTempMax_1_.
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Volt_V", "5d9970a2-8577-3f48-7174-692f752c7761", "V", "UNIT");
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            // The dependency names the field by the string "STD_LockingState_1", and the compiler
            // does not check that string. Renaming the public field at the top of this part
            // therefore means updating every such literal, of which there are nine in this file.
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_OffsetLowElectrode2_1_GlobalDep), "STD_LockingState_1");
            result[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Offs. low E2", "d5596b56-2d1e-1220-3df5-0001a7cdacf1", "Offs. low E2", "no description available");
            // This factory uses the one-byte form with 4, as MID_GainMode_1_ and
            // MID_GainHighDifference_1_ do. The other UserLevelAttribute calls pass two integers,
            // such as (1, 4) or (3, 4).
            result[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_ElecTempMax_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ElecTempMax_1_Attrs()
        {
            // Ten slots. This is the only factory that uses the dynamic forms of default, range
            // and unit instead of the constant ones.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[10];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(699)));
            // The non-empty help links in this file all follow the parameter name plus "1.html":
            // this one, MID_FlowFilter_1_, MID_ExternalInputSelector_1_ and MID_ZeroPoint_1_.
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_ElecTempMax_1_1.html");
            // The dynamic default of 0F lies inside the dynamic range set on the next line, so the
            // starting value passes the FloatMinMaxRule check.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(0F);
            // These bounds match the ±3.4E+38 constant range of MID_ZeroPoint_1_, but here they
            // come from the dynamic variant.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(-3.4E+38F, 3.4E+38F);
            // "6.1f" shows one decimal padded to six characters, so 42.37 is shown as "  42.4".
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.1f");
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            // Unlike the constant volt, metre and ohm units elsewhere in this file, this unit uses
            // DynamicUnitAttribute with key "_unit".
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "4d538aab-8e75-6217-2635-232433030537", "unit", "UNIT");
            // This is the only dependency that names two fields: the locking state and
            // SU_Temperature_1, both public fields declared at the top of this part. Renaming
            // either one requires changing this string as well.
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_ElecTempMax_1_GlobalDep), "STD_LockingState_1", "SU_Temperature_1");
            result[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MaximumValueX", "b3f1e6ed-fd85-003a-3481-5b6c756e657a", "Maximum value", "All-time maximum value of electronics temperature.");
            // The two-integer form (1, 4) is used here, the same pair as in no other factory in
            // this file.
            result[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 4);
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_FlowFilter_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_FlowFilter_1_Attrs()
        {
            // Nine slots. This byte parameter uses a U8 default and a byte range where the float
            // parameters use float ones.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[9];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(843)));
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_FlowFilter_1_1.html");
            // The default of 7 lies inside the 0..15 range on the next line and matches the
            // "(0...15)" stated in the label's description text.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((byte)(7)));
            // The byte casts make both bounds byte values, so they match the byte default above
            // and the U8MinMaxRule below. A value such as 16 falls outside the range.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((byte)(0)), ((byte)(15)));
            result[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule));
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_FlowFilter_1_GlobalDep), "STD_LockingState_1");
            // This parameter and MID_ExternalInputSelector_1_ are the only two with a
            // DatasetAffinityAttribute, and both pass the same 3 and the same string member.
            // Changing one without the other makes their affinities differ.
            result[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "FlowDamping", "bff08999-8c57-2e21-538f-5b47737a5a91", "Flow damping", "system damping (0...15) of the MID specific filter-block");
            // The user level is (1, 2), the same pair MID_ExternalInputSelector_1_ uses.
            result[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_ConductivityModelType_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ConductivityModelType_1_Attrs()
        {
            // Seven slots. This parameter has a U8MinMaxRule but, unlike MID_FlowFilter_1_, no
            // byte default or byte range attribute, and no label format.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[7];
            result[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            // The value 873 is distinct from every other HART number passed in this file.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(873)));
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // The U8 rule is the only constraint here. With no range attribute in this array, the
            // rule has no bound given by this factory.
            result[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule));
            // The label shares the description text "Testpoint for conductivity analysis function"
            // with MID_ConductivityN_1_.
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Conductivity Model Type", "6ca198da-99ce-7090-9850-300a68500b34", "Conductivity Model Type", "Testpoint for conductivity analysis function");
            result[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_ExternalInputSelector_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ExternalInputSelector_1_Attrs()
        {
            // Nine slots for an enumerated parameter, built from a raw ushort default, the enum
            // type that lists allowed values, and EDDEnumValidationRule.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[9];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(879)));
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_ExternalInputSelector_1_1.html");
            // The default is given as a raw ushort, apart from the enum type on the next line. If
            // either changes, keep the default equal to a value that type defines, or the starting
            // value and the allowed list disagree.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((ushort)(33004)));
            // The typeof argument supplies the value list. MID_GainMode_1_ and
            // MID_EPDElectrodeAvailable_1_ follow the same default, list and rule pattern with
            // their own enum types.
            result[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ExternalInputSelector_ENUM16));
            // The enum validation rule takes no extra argument, unlike FloatMinMaxRule.
            result[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_ExternalInputSelector_1_GlobalDep), "STD_LockingState_1");
            // The arguments are identical to those on MID_FlowFilter_1_.
            result[6] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ExternalValue", "77e0b20e-1201-b59c-adf8-9ed3f7dfed8c", "External value", "no description available");
            result[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_GainMode_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_GainMode_1_Attrs()
        {
            // Nine slots, beginning with NotPrintableAttribute, so the slot positions differ from
            // other factories. No code should depend on an attribute sitting at a fixed index
            // across these arrays.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[9];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(724)));
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // This is a raw ushort default for the enum on the next line and must stay a value of
            // that type.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((ushort)(32809)));
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(AmplifierGainMode_ENUM16));
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            // The dependency names only the locking-state field.
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_GainMode_1_GlobalDep), "STD_LockingState_1");
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Gain mode", "b5e6e8ca-ebc2-9ead-cba5-c4dad1d53797", "Gain mode", "setzt den mode für die analoge vorverstärkung ");
            result[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_CoatingType_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_CoatingType_1_Attrs()
        {
            // Eight slots in the validity-level pattern: readable/writable flags, no default, no
            // range and no dependency.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[8];
            result[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(1024)));
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // "6.0f" shows no decimals, so 2.7 is shown as "     3", rounded and padded to six
            // characters.
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.0f");
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingType", "32206c04-feea-7299-7ffd-abf0d2eae7e2", "CoatingType", "no description available");
            result[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_GainHighDifference_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_GainHighDifference_1_Attrs()
        {
            // Ten slots for a float parameter with a constant default and a non-negative range.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[10];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(816)));
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // The default of 1F lies inside the 0..3E+38 range on the next line.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1F);
            // The lower bound of 0 means a negative value such as -0.5 falls outside this range.
            result[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3E+38F);
            result[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_GainHighDifference_1_GlobalDep), "STD_LockingState_1");
            result[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Gain high diff.", "1c504d16-6e69-fc22-b25c-1e3037d5aac4", "Gain high diff.", "no description available");
            result[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_NominalDiameter_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_NominalDiameter_1_Attrs()
        {
            // Ten slots. This float parameter has a constant default, a range, a metre unit and a
            // locking-state dependency.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[10];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(719)));
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // The default 0.08 is in metres, per the unit below, and sits inside the 0.001..3E+38
            // range.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(0.08F);
            // The lower bound of 0.001 excludes zero and any negative diameter, so 0 is outside
            // the range even though 0.001 is inside.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0.001F, 3E+38F);
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
            // This is the only metre unit in this file.
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Meter_m", "328b8ca3-8588-3048-6140-6c710c04052b", "m", "UNIT");
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_NominalDiameter_1_GlobalDep), "STD_LockingState_1");
            result[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "NominalDiameter", "bfbaf9cc-04ec-b0a5-cde4-8f655e6e7f89", "Nominal diameter", "Nominal diameter of the sensor tube. used to calculate flow values.");
            // The user level (3, 4) matches MID_EPDElectrodeAvailable_1_.
            result[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(3, 4);
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_CoatingZ_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_CoatingZ_1_Attrs()
        {
            // Nine slots in the validity-level pattern, with an ohm unit added to it.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[9];
            result[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(860)));
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
            // This is the only ohm unit here.
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "48815c95-6f7c-38d5-0204-0df717fe1226", "Ohm", "UNIT");
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Coating Z", "b8dbe8ca-ebbe-aca5-d1ee-c1e085d05396", "Coating Z", "Testpoint for coating detection");
            result[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_PWMUHoldVoltage_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_PWMUHoldVoltage_1_Attrs()
        {
            // Six slots, the fewest in this file. This is the only factory without a label, and it
            // has no format, unit, default or range either.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute();
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(857)));
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // U16MinMaxRule is the only constraint, and this array supplies no range for it.
            result[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U16MinMaxRule));
            result[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(((byte)(4)));
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_EPDElectrodeAvailable_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_EPDElectrodeAvailable_1_Attrs()
        {
            // Nine slots. This is the only factory with NotPersistentAttribute, and it does not
            // carry NotPrintableAttribute.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[9];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute();
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(806)));
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("");
            // This is a raw ushort default for the enum type on the next line and must stay one of
            // its values.
            result[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((ushort)(33138)));
            // NoYes_ENUM16 supplies the allowed values, checked by EDDEnumValidationRule on the
            // next line.
            result[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16));
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule));
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_EPDElectrodeAvailable_1_GlobalDep), "STD_LockingState_1");
            result[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_EPD Elec. Avail.", "58763155-3f22-ba30-214e-e9aef32a4352", "EPD Elec. Avail.", "Descibes if the sensor provides a dedicated electrode for the EmptyPipeDetection measurment.");
            // The user level (3, 4) matches MID_NominalDiameter_1_.
            result[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(3, 4);
            return result;
        }
        
        /// <summary>
        /// Generated member method instantiation for instance-specific attribute MID_ZeroPoint_1_.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ZeroPoint_1_Attrs()
        {
            // Eight slots. This float parameter has a constant range and a dependency but no
            // default attribute and no unit.
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[8];
            result[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(712)));
            result[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("MID_ZeroPoint_1_1.html");
            // The bounds are ±3.4E+38, just inside float.MaxValue and the same values
            // MID_ElecTempMax_1_ uses in dynamic form.
            result[2] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-3.4E+38F, 3.4E+38F);
            // "6.0f" shows the zero point without decimals, so 12.6 is shown as "    13".
            result[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.0f");
            result[4] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F);
            result[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(MID_ZeroPoint_1_GlobalDep), "STD_LockingState_1");
            result[6] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ZeroPoint", "4e839886-5e85-2940-598f-486b7e73682e", "Zero point", "Sensor Zeropoint in PIPO.");
            // The user level (1, 3) appears in no other factory in this file.
            result[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 3);
            return result;
        }
    }
}
