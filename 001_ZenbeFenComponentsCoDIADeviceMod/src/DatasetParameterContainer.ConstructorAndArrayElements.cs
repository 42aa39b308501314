/*
 * Declares device parameters for a dataset as framework data objects, each described by an array
 * of decorator attributes. The outer partial container holds two public data-object fields and two
 * static JSON-style path strings. The nested containers each wrap one data object whose attribute
 * array comes from a private static factory method. Several of those attributes point back to the
 * outer container's LocalUserLevel path string. Each factory fills its array slot by slot, so the
 * array length and the highest index must always match.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    using System.Runtime.CompilerServices;

    using CoDIA.Extension.Frameworks.CommunicationDataTypes;
    using CoDIA.Extension.Frameworks.DataObjects;
    using CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.Exceptions;
    using CoDIA.Extension.Frameworks.DataObjects.Framework;
    using CoDIA.Extension.Frameworks.DataObjects.GoodOperation;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.ADIShared.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using CoDIA.Extension.Frameworks.DataObjects.Representation.Framework;
    using CoDIA.Extension.Frameworks.DataObjects.Representation.HART;
    using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using CoDIA.Extension.Frameworks.DataObjects.Rules;
    using CoDIA.Extension.Frameworks.EDDDataObjects;
    using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using CoDIA.Extension.Frameworks.CommunicationDataTypes.EDDI32Data_Infrastructure;
    using CoDIA.Infrastructure.Express;
    using CoDIA.Infrastructure.DynamicModel;
    using CoDIA.Infrastructure.DynamicModel.Factories;

    
    
    public partial class DatasetParameterContainer : DataObjectContainerBase {
        /// <summary>
        /// Path string for the up/download dataset parameter, written in the same
        /// "$.Parameters.&lt;name&gt;" form as the other path strings here.
        /// </summary>
        private static readonly string _String_UpDownloadDatasetParameter = "$.Parameters.UpDownloadDatasetParameter";

        /// <summary>
        /// Path to the local user level parameter. Every user-level attribute in the nested arrays
        /// reads this one field, so changing the path here updates them all at once.
        /// </summary>
        private static readonly string _String_Parameters_LocalUserLevel = "$.Parameters.LocalUserLevel";
        
        /// <summary>
        /// Data object for the local user level. Its path is held separately in
        /// _String_Parameters_LocalUserLevel.
        /// </summary>
        public EDDI32DataObject LocalUserLevel;

        /// <summary>
        /// Data object for the up/download dataset parameter. Its path is held in
        /// _String_UpDownloadDatasetParameter.
        /// </summary>
        public EDDEnumerated16DataObject UpDownloadDatasetParameter;

        /// <summary>
        /// Passes the attributes provider straight to DataObjectContainerBase and does nothing
        /// else. By contrast, the nested containers below rely on their implicit parameterless
        /// constructors.
        /// </summary>
        public DatasetParameterContainer(AttributesProvider myAttributes) : 
                base(myAttributes) {
        }
    
        /// <summary>
        /// Builds an attribute set made of a U16 constant default of 408 and a marker that adds no
        /// constraints. The set is private to this class.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MaxCountPrintableMenuParameter_Attrs() {
            // The array has two slots, one for each assignment below. Adding a third attribute
            // without enlarging the array would throw IndexOutOfRangeException at attrs[2].
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[2];
            
            attrs[0] = new NoConstraintsAttribute();
            
            attrs[1] = new ConstantU16DefaultAttribute(408);
            return attrs;
        }

        /// <summary>
        /// Container that holds a single float data object, the calibration factor element. Its
        /// whole definition comes from the static attribute factory below.
        /// </summary>
        public class Dev_CalHistoryCalibrationFactor_1_Array : DataObjectContainerBase {

		    /// <summary>
		    /// Passes the factory as a method group, not as its result, so the EDDFloatDataObject
		    /// constructor decides when the array is built.
		    /// </summary>
		    public EDDFloatDataObject Dev_CalHistoryCalibrationFactor_1 = new EDDFloatDataObject(Dev_CalHistoryCalibrationFactor_1_Attrs);

            /// <summary>
            /// Returns seven attributes: device access flags, HART communication settings, an empty
            /// help link, a "6.5f" display format, a float min/max rule, a localised label and a
            /// user-level validity check.
            /// </summary>
            private static DataObjectDecoratorAttributeBase[] Dev_CalHistoryCalibrationFactor_1_Attrs() {
                // The length of 7 covers indices 0 to 6. The length and the last index must change
                // together whenever an attribute is added or removed.
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
                
                attrs[0] = new DeviceReadableWritableAttribute(true, false);
                
                attrs[1] = new CommunicationConfigHARTAttribute(669, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                attrs[3] = new ConstantEDDEditDisplayFormatAttribute("6.5f");
                
                // Attaches FloatMinMaxRule by its type and passes 0.00001F on to it as an extra
                // argument.
                attrs[4] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);
                
                // The label is built from a resource name, a key, an identifier, a fallback
                // template containing a {0} placeholder, a description text and a trailing number.
                attrs[5] = new DynamicLabelAttribute("DeviceModelResources", "CalibrationFactor_Array", "24577956-444a-d72f-3153-ef484d2156ec", "Calibration factor {0}", "no description available", 7);
                
                // Ties validity to user level 3, read from the outer container's LocalUserLevel
                // path.
                attrs[6] = new UserLevelValidityAttribute(3, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }        }

        /// <summary>
        /// Container for a single ASCII string element holding the calibration date/time.
        /// </summary>
        public class Dev_CalTimeHistoryEntriesString_1_Array : DataObjectContainerBase {

		    /// <summary>
		    /// Like the other nested fields, this receives its attribute factory as a delegate.
		    /// </summary>
		    public EDDStringASCIIDataObject Dev_CalTimeHistoryEntriesString_1 = new EDDStringASCIIDataObject(Dev_CalTimeHistoryEntriesString_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] Dev_CalTimeHistoryEntriesString_1_Attrs() {
                // Nine slots (indices 0 to 8), so this array is two longer than the float factory
                // above because of its default and regex attributes.
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
                
                attrs[0] = new DeviceReadableWritableAttribute(true, false);
                
                attrs[1] = new CommunicationConfigHARTAttribute(654, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                // The default "00.00.00 00:00" is 14 characters long, so it passes the
                // 16-character regex and size limits below.
                attrs[3] = new ConstantStringDefaultAttribute("00.00.00 00:00");
                
                // The pattern accepts any string of 0 to 16 characters, where '.' matches any
                // character except a newline. The StringRegexValidationMatchRule added in the next
                // slot applies it.
                attrs[4] = new ConstantStringValidationRegexAttribute("^.{0,16}$");
                
                attrs[5] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
                
                // A size of 16 matches the regex upper bound. If one is changed without the other,
                // the allowed length and the declared size would disagree.
                attrs[6] = new EDDStringSizeAttribute(16);
                
                attrs[7] = new DynamicLabelAttribute("DeviceModelResources", "CalibrationDateTime_Array", "a13f654d-6a69-ce24-0b5d-27331c345455", "Calibration date/time {0}", "no description available", 7);
                
                // Unlike the calibration factor, this string element has no display format. It
                // does use the same user level 3 validity check.
                attrs[8] = new UserLevelValidityAttribute(3, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }        }

        /// <summary>
        /// Container for the plant formula name, stored as an ASCII string.
        /// </summary>
        public class MID_PlantFormulaName_1_Array : DataObjectContainerBase {
		    public EDDStringASCIIDataObject MID_PlantFormulaName_1 = new EDDStringASCIIDataObject(MID_PlantFormulaName_1_Attrs);

            /// <summary>
            /// Unlike the calibration entries, this element has a NotPrintableAttribute, a
            /// dependency on STD_LockingState_1, and a UserLevelAttribute in place of a validity
            /// attribute.
            /// </summary>
            private static DataObjectDecoratorAttributeBase[] MID_PlantFormulaName_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
                
                attrs[0] = new NotPrintableAttribute();
                
                attrs[1] = new CommunicationConfigHARTAttribute(742, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                attrs[3] = new ConstantStringValidationRegexAttribute("^.{0,30}$");
                
                attrs[4] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
                
                attrs[5] = new EDDStringSizeAttribute(30);
                
                // Binds the dependency type MID_PlantFormulaName_1_GlobalDep to the parameter at
                // "$.Parameters.STD_LockingState_1". The same locking-state path is reused by
                // every MID_ element with a dependency.
                attrs[6] = new DependencyAttribute(typeof(MID_PlantFormulaName_1_GlobalDep), "$.Parameters.STD_LockingState_1");
                
                attrs[7] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_PlantFormulaName_Array", "7ec8deea-d5c8-1b76-9cb6-62548ea3d096", "PlantFormulaName {0}", "no description available", 7);
                
                // Requires user level 4, again looked up through the shared LocalUserLevel path.
                attrs[8] = new UserLevelAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the UHold float element, which carries a voltage unit.
        /// </summary>
        public class MID_UHold_1_Array : DataObjectContainerBase {
		    public EDDFloatDataObject MID_UHold_1 = new EDDFloatDataObject(MID_UHold_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] MID_UHold_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
                
                attrs[0] = new DeviceReadableWritableAttribute(true, false);
                
                attrs[1] = new NotPrintableAttribute();
                
                attrs[2] = new CommunicationConfigHARTAttribute(869, 1);
                
                attrs[3] = new ConstantHelpLinkAttribute("");
                
                attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
                
                // The unit is resolved from the resource table by its key, with "V" as the
                // fallback text and "UNIT" as the last argument.
                attrs[5] = new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "4d782b36-2014-cad5-0216-e5060ff903ef", "V", "UNIT");
                
                attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);
                
                attrs[7] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_UHold_Array", "d03b4f6e-5e22-102d-2169-d28eeadcd3d8", "UHold {0}", "Hold Voltage H-Bridge", 7);
                
                // Uses UserLevelValidityAttribute at level 4. MID_TShot_1 does the same, while the
                // string and U16 MID_ elements use UserLevelAttribute.
                attrs[8] = new UserLevelValidityAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the FlexMessageNumber element, an unsigned 16-bit value.
        /// </summary>
        public class MID_FlexMessageNumber_1_Array : DataObjectContainerBase {
		    public EDDU16DataObject MID_FlexMessageNumber_1 = new EDDU16DataObject(MID_FlexMessageNumber_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] MID_FlexMessageNumber_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
                
                attrs[0] = new NotPrintableAttribute();
                
                attrs[1] = new CommunicationConfigHARTAttribute(758, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                // The range 0 to 65535 spans the full ushort domain, so U16MinMaxRule can reject
                // no ushort value under this range. The explicit casts make the constructor
                // receive ushort values rather than int.
                attrs[3] = new ConstantRangeAttribute(((ushort)(0)), ((ushort)(65535)));
                
                attrs[4] = new ConstraintAttribute(typeof(U16MinMaxRule));
                
                // Uses the same locking-state path as the other MID_ dependencies, with its own
                // dependency type.
                attrs[5] = new DependencyAttribute(typeof(MID_FlexMessageNumber_1_GlobalDep), "$.Parameters.STD_LockingState_1");
                
                attrs[6] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_FlexMessageNumber_Array", "f030c7cf-d2a9-726d-8fc2-8780776b9ac6", "FlexMessageNumber {0}", "no description available", 7);
                
                attrs[7] = new UserLevelAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the TShot float element, expressed in milliseconds.
        /// </summary>
        public class MID_TShot_1_Array : DataObjectContainerBase {
		    public EDDFloatDataObject MID_TShot_1 = new EDDFloatDataObject(MID_TShot_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] MID_TShot_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
                
                attrs[0] = new DeviceReadableWritableAttribute(true, false);
                
                attrs[1] = new NotPrintableAttribute();
                
                attrs[2] = new CommunicationConfigHARTAttribute(855, 1);
                
                attrs[3] = new ConstantHelpLinkAttribute("");
                
                attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
                
                // The unit is taken from resource key "milliSecond_ms" with "ms" as the fallback,
                // following the same argument layout as the UHold unit.
                attrs[5] = new ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "4d8f9e36-2014-cad5-0215-f0fe120a03ef", "ms", "UNIT");
                
                attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);
                
                attrs[7] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_TShot _Array", "db34527e-1f40-de2d-3251-4b99e3dfe3d7", "TShot  {0}", "Shot time", 7);
                
                attrs[8] = new UserLevelValidityAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the plant formula text, an ASCII string of up to 126 characters.
        /// </summary>
        public class MID_PlantFormula_1_Array : DataObjectContainerBase {
		    public EDDStringASCIIDataObject MID_PlantFormula_1 = new EDDStringASCIIDataObject(MID_PlantFormula_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] MID_PlantFormula_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
                
                attrs[0] = new NotPrintableAttribute();
                
                attrs[1] = new CommunicationConfigHARTAttribute(734, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                // The regex allows 0 to 126 characters and must stay in step with
                // EDDStringSizeAttribute(126) two slots later.
                attrs[3] = new ConstantStringValidationRegexAttribute("^.{0,126}$");
                
                attrs[4] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
                
                attrs[5] = new EDDStringSizeAttribute(126);
                
                // Same STD_LockingState_1 path as the other formula parameters, but with a
                // dependency type of its own.
                attrs[6] = new DependencyAttribute(typeof(MID_PlantFormula_1_GlobalDep), "$.Parameters.STD_LockingState_1");
                
                attrs[7] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_PlantFormula_Array", "90c8a0b6-e6c5-4564-fe4d-451b2e456553", "PlantFormula {0}", "no description available", 7);
                
                attrs[8] = new UserLevelAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the FlexMessageFormula string. At ten attributes it has the largest array
        /// in this class.
        /// </summary>
        public class MID_FlexMessageFormula_1_Array : DataObjectContainerBase {
		    public EDDStringASCIIDataObject MID_FlexMessageFormula_1 = new EDDStringASCIIDataObject(MID_FlexMessageFormula_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] MID_FlexMessageFormula_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
                
                attrs[0] = new NotPrintableAttribute();
                
                attrs[1] = new CommunicationConfigHARTAttribute(766, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                // The default "0" is a single character, well inside the 0 to 126 range that the
                // regex allows.
                attrs[3] = new ConstantStringDefaultAttribute("0");
                
                attrs[4] = new ConstantStringValidationRegexAttribute("^.{0,126}$");
                
                attrs[5] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
                
                // The declared size of 126 equals the regex bound, as in MID_PlantFormula_1.
                attrs[6] = new EDDStringSizeAttribute(126);
                
                attrs[7] = new DependencyAttribute(typeof(MID_FlexMessageFormula_1_GlobalDep), "$.Parameters.STD_LockingState_1");
                
                attrs[8] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_FlexMessageFormula_Array", "fa32154a-d3ac-7373-73e0-98a57f7f6c9c", "FlexMessageFormula {0}", "no description available", 7);
                
                attrs[9] = new UserLevelAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the PlantFormulaValue float element, with an explicit range and a
        /// six-decimal display format.
        /// </summary>
        public class MID_PlantFormulaValue_1_Array : DataObjectContainerBase {
		    public EDDFloatDataObject MID_PlantFormulaValue_1 = new EDDFloatDataObject(MID_PlantFormulaValue_1_Attrs);

            private static DataObjectDecoratorAttributeBase[] MID_PlantFormulaValue_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
                
                attrs[0] = new NotPrintableAttribute();
                
                attrs[1] = new CommunicationConfigHARTAttribute(750, 1);
                
                attrs[2] = new ConstantHelpLinkAttribute("");
                
                // The bounds of ±3E+38 lie just inside float's maximum of about 3.4E+38, so the
                // range is near the full float span. The FloatMinMaxRule in slot 5 works alongside
                // it.
                attrs[3] = new ConstantRangeAttribute(-3E+38F, 3E+38F);
                
                attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.6f");
                
                // Same rule type and extra 0.00001F argument as the other float elements.
                attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);
                
                attrs[6] = new DependencyAttribute(typeof(MID_PlantFormulaValue_1_GlobalDep), "$.Parameters.STD_LockingState_1");
                
                attrs[7] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_PlantFormulaValue_Array", "cd2bd2e9-e7c3-6642-8ddc-947d735db7ce", "PlantFormulaValue {0}", "no description available", 7);
                
                attrs[8] = new UserLevelAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

        /// <summary>
        /// Container for the SelectTestPoint element, a U16 with the same full 0 to 65535 range as
        /// FlexMessageNumber.
        /// </summary>
        public class MID_SelectTestPoint_1_Array : DataObjectContainerBase {
		    public EDDU16DataObject MID_SelectTestPoint_1 = new EDDU16DataObject(MID_SelectTestPoint_1_Attrs);
            private static DataObjectDecoratorAttributeBase[] MID_SelectTestPoint_1_Attrs() {
                DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];

                attrs[0] = new NotPrintableAttribute();

                attrs[1] = new CommunicationConfigHARTAttribute(703, 1);

                attrs[2] = new ConstantHelpLinkAttribute("");

                // The explicit ushort casts make both bounds match the U16 data object type.
                attrs[3] = new ConstantRangeAttribute(((ushort)(0)), ((ushort)(65535)));

                attrs[4] = new ConstraintAttribute(typeof(U16MinMaxRule));

                attrs[5] = new DependencyAttribute(typeof(MID_SelectTestPoint_1_GlobalDep), "$.Parameters.STD_LockingState_1");

                attrs[6] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_SelectTestPoint_Array", "6dcde4bb-ccae-7f98-8679-6c9194ba4d42", "SelectTestPoint {0}", "Selection parameter for Testpoint Selector object.", 7);

                // Ends at slot 7, which fills the eight-slot array exactly, and requires user
                // level 4 through the shared LocalUserLevel path.
                attrs[7] = new UserLevelAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
                return attrs;
            }
        }

    }
}
