/*
 * Declares part of a parameter container: six public data-object fields for adjustment, locking
 * and monitoring parameters, plus fourteen private static factories that each build a fresh array
 * of decorator attributes for one parameter. Each factory bundles the settings handed to the
 * framework for its parameter: device read and write flags, a HART communication number, display
 * format, unit, default, range, constraint rule, dependency class with the parameter names it
 * watches, label texts and user level. Several factories refer by string to fields declared here,
 * most often STD_LockingState_1, so those field names and the strings must stay in step. The
 * factories share no state and need no call order.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using MyContainerTypeName = DatasetParameterContainer;
    using MyKindOfOperation = global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Attributes.ConstantDatasetFlashKindAttribute.KindOfOperation;


    /// <summary>
    /// This container holds all parameters that are referenced by the Dataset that &apos;/Transmitter/Dataset_Sets/Dataset_Parameter&apos;.
    /// This are e.g. instances of class EDDxyzDataObject.
    /// </summary>
    public partial class DatasetParameterContainer
        : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
    {

        /// <summary>
        /// Parameter MonitoringSelector
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject @FLOW_MeasVarMonitoringSelector_1;

        /// <summary>
        /// Parameter AdjustControl
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject @MID_EPDAdjustControl_1;

        /// <summary>
        /// Parameter FullAdjustValue
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject @MID_EPDFullAdjustValue_1;

        /// <summary>
        /// Parameter EmptyAdjustValue
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDFloatDataObject @MID_EPDEmptyAdjustValue_1;

        /// <summary>
        /// Parameter MID_EPDAdjustState
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDEnumerated16DataObject @MID_EPDAdjustState_1;

        /// <summary>
        /// Parameter LockingState
        /// </summary>
        public global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.EDDBitEnumerated16DataObject @STD_LockingState_1;

        /// <summary>
        /// Builds the attribute set for a value flagged device-readable but not device-writable. It
        /// is the one factory here that constrains with U8MinMaxRule rather than a float, enum or
        /// string rule, and it is kept out of printing. Like every factory in this file that passes
        /// true and false to DeviceReadableWritableAttribute, it states its user level through
        /// UserLevelValidityAttribute rather than UserLevelAttribute.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_MSPError_1_Attrs()
        {
            // A new array and new attribute objects are created on each call, so a caller that
            // changes the returned array cannot affect what the next caller receives. Entries come
            // back in the order written.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)854),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a read-only float value that is not printable, at user level
        /// 4. It has no unit, no label and no default. Its set matches MID_MSPTimeoutCP_1_Attrs
        /// entry for entry except for the HART number.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CoilLowRegulationError_1_Attrs()
        {
            // The "6.4f" edit format and the FloatMinMaxRule constraint with its 0.00001F argument
            // appear unchanged in every float factory in this file. The arrays are built
            // separately, so changing one parameter's precision or rule means editing only its own
            // array.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)881),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a read-only float in milliseconds that, unlike most read-only
        /// values here, is printable and carries a label. Its user level, passed through
        /// UserLevelValidityAttribute, is 3 rather than the 4 used by the hidden test values.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CurrentMeasuringPeriod_1_Attrs()
        {
            // The label description says this value shows the measuring period as it is adjusted
            // at the moment when mains synchronisation is active. The writable selector whose
            // label reads "AC mains synchronisation" is built in MID_PowerLineSyncMode_1_Attrs. No
            // dependency or refresh attribute in this file links the two.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)829),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "6ce6f91d-9586-3444-6954-787b7e6a7692", "ms", "UNIT"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentMeasuringPeriod", "2202501c-7b80-1d19-28fb-7ed6e8e4ed04", "Current measuring period", @"The measuring period is the time for which the magnetic field in the sensor is kept at the same polarity (positive or negative). The value is preset depending of the pipe diameter. However, when the Promag 400 is powered with an AC voltage (e.g. 230V 50Hz AC from the mains power) it can synchronize *exactly* to the frequency of the mains. This means (automatically) stretching or shortening the measuring period to fit the momentary mains frequency. This synchronization can greatly reduce disturbances caused by electromagnetic interference in industrial environments. The value of the current measuring period  represents the automatically adjusted value at the present moment in time."),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)3)
            };
        }

        /// <summary>
        /// Builds the attributes for another non-printable read-only float at user level 4, with no
        /// unit, label or default.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_MSPTimeoutCP_1_Attrs()
        {
            // Apart from the number given to CommunicationConfigHARTAttribute (871 here, 881 in
            // the coil-regulation set), these entries match MID_CoilLowRegulationError_1_Attrs in
            // type, arguments and order. Each HART number in this file is distinct.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)871),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for the adjustment trigger stored in the MID_EPDAdjustControl_1
        /// field. It is not persistent and not visible, and its default is a ushort checked against
        /// the EPDAdjustControl_ENUM16 list through EDDEnumValidationRule. Its user level of 2 is
        /// the lowest cast found in this file. It is the only factory here that names two watched
        /// parameters, FLOW_MeasVarMonitoringSelector_1 and STD_LockingState_1, both declared as
        /// fields above. It also carries the only non-empty help-link value in the file.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_EPDAdjustControl_1_Attrs()
        {
            // RefreshParametersAttribute receives 1000 as is, followed by four names: the trigger
            // itself and the adjust state, empty value and full value. All five names in this
            // array's dependency and refresh attributes match fields declared at the top of this
            // class. Renaming any of those fields without editing these strings leaves them naming
            // nothing.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)805),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@"MID_EPDAdjustControl_1_1.html"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((ushort)32823),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.EPDAdjustControl_ENUM16)),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_EPDAdjustControl_1_GlobalDep), @"FLOW_MeasVarMonitoringSelector_1", @"STD_LockingState_1"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(1000, @"MID_EPDAdjustControl_1", @"MID_EPDAdjustState_1", @"MID_EPDEmptyAdjustValue_1", @"MID_EPDFullAdjustValue_1"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "NewAdjustment", "9bec03df-1009-b0b2-c401-421846256da0", "New adjustment", @"Trigger to start empty or full adjust for EmptyPipeDetection"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "NewAdjustment_TT", "b8f7e615-03f5-a2b3-e2c4-738e325f8575", "Select type of adjustment", @"Trigger to start empty or full adjust for EmptyPipeDetection"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)2)
            };
        }

        /// <summary>
        /// Builds the attributes for a read-only, non-printable float whose label describes it as a
        /// test point for coating detection. Its user level of 4 is set through
        /// UserLevelValidityAttribute, matching the other read-only factories.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CoatingP_1_Attrs()
        {
            // The label attribute takes the resource set "DeviceModelResources", a resource key
            // (here one containing a space), an identifier, then a label text and a description
            // text. The other labelled factories in this file pass their arguments in the same
            // order.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)861),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Coating P", "b8d1e8ca-ebbe-aca5-d1ee-c1e085c65396", "Coating P", @"Testpoint for coating detection"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a string parameter that carries no device read/write flag and
        /// no label. Its default is a single space, and it depends on STD_LockingState_1 through
        /// its own dependency class. Its user level is set with UserLevelAttribute, at 4.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_MassFlowAssignable_1_Attrs()
        {
            // The regex ^.{0,126}$ and EDDStringSize of 126 set the same upper length. For
            // example, the default " " has length 1 and matches, while a 127-character string
            // fails. Because '.' excludes '\n' in .NET by default, any text containing a newline
            // also fails. Keep the two limits equal when changing either.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)774),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantStringDefaultAttribute(@" "),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantStringValidationRegexAttribute("^.{0,126}$"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Constraints.StringRegexValidationMatchRule)),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.EDDStringSizeAttribute((uint)126U),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_MassFlowAssignable_1_GlobalDep), @"STD_LockingState_1"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a non-persistent, non-printable enum trigger checked against
        /// HardwareAdjust_ENUM16. Its label calls it a production parameter that starts the
        /// hardware adjust. It watches only STD_LockingState_1 and sits at user level 4.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_HardwareAdjust_1_Attrs()
        {
            // The ushort default 32823 is the same literal used by MID_EPDAdjustControl_1_Attrs,
            // but each default is checked against its own enum type. Any new default should
            // therefore be a value of HardwareAdjust_ENUM16, since EDDEnumValidationRule is
            // attached with that list.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)809),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((ushort)32823),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.HardwareAdjust_ENUM16)),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_HardwareAdjust_1_GlobalDep), @"STD_LockingState_1"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Hardware adjust", "2b602c18-3f69-1931-1f38-a495e4d5f5fc", "Hardware adjust", @"production parameter to trigger the hardware adjust."),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a read-only, printable float in volts, labelled as the
        /// potential of the pipe GND electrode. It follows the same shape as the measuring-period
        /// set: unit, label and user level 3 through UserLevelValidityAttribute.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CurrentPipeGNDPotential_1_Attrs()
        {
            // Unit and label attributes share one argument pattern: resource set, resource key,
            // identifier, display text, then for units the fixed category "UNIT". Here the unit
            // text passed is "V".
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)880),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Volt_V", "9dbcfaf1-6762-0f26-7178-78778964739f", "V", "UNIT"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentElectrodeXPotential_Pipe GND", "a1a4887c-7581-4306-026c-3e20514e3553", "Current potential electrode Pipe GND", @"Potential of the pipe GND electrode"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)3)
            };
        }

        /// <summary>
        /// Builds the attributes for the writable enum that selects mains synchronisation or fixed
        /// timing, checked against PowerLineSyncMode_ENUM16 with default 32809. It watches
        /// STD_LockingState_1 and sits at user level 3. It is the only factory here with a
        /// DatasetAffinityAttribute.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_PowerLineSyncMode_1_Attrs()
        {
            // DatasetAffinityAttribute is built through the two using aliases at the top of the
            // namespace. The operation kind is passed as a cast of 3, and the dataset string is
            // read from a static member of this container class. Changing either alias target
            // changes what this line refers to.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)827),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute((ushort)32809),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.PowerLineSyncMode_ENUM16)),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_PowerLineSyncMode_1_GlobalDep), @"STD_LockingState_1"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute((MyKindOfOperation)3, MyContainerTypeName._String_UpDownloadDatasetParameter),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "PowerLineSyncMode", "c5e8fbc6-1003-977b-cff2-b6b2babecb7a", "AC mains synchronisation", @"select if MID try to run synchrone to powerline or with fixed timing."),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)3)
            };
        }

        /// <summary>
        /// Builds the attributes for a non-persistent, non-printable float gain with default 1,
        /// limited by ConstantRangeAttribute and watching STD_LockingState_1. Its label text gives
        /// no description.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_GainLowElectrode1_1_Attrs()
        {
            // The range runs from 0 to 3E+38, just below float.MaxValue (about 3.4E+38). The
            // default of 1 lies inside it, and a negative gain such as -0.5 lies outside it. If
            // the default is changed, keep it within these bounds.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPersistentAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)812),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1F),
                new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3E+38F),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_GainLowElectrode1_1_GlobalDep), @"STD_LockingState_1"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Gain low E1", "2f3f166b-7373-cdd5-e5f1-82bcafc28cfd", "Gain low E1", @"no description available"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a read-only, non-printable float whose label calls it a test
        /// point for the conductivity analysis function. It takes the same "6.4f" format and
        /// FloatMinMaxRule constraint as the other floats, even though its label speaks of
        /// iterations.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_ConductivityOptimizerIterations_1_Attrs()
        {
            // Its 731 is the smallest HART number passed in this file, and 1021 in the
            // CoatingZEmpty set is the largest. Both fit easily in the short cast, whose limit is
            // 32767.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true/*_IsDeviceReadable*/, false/*_IsDeviceWritable*/),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)731),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Optimizer Iterations", "a0bffab8-f46f-409a-a0c0-53a299add7be", "Optimizer Iterations", @"Testpoint for conductivity analysis function"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for a writable float in ohms with default 20000 and range 0 to
        /// 3E+38, at user level 4. It is the only factory here whose DependencyAttribute names no
        /// watched parameter, so it does not tie itself to STD_LockingState_1 as the other writable
        /// parameters do.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_CoatingZEmpty_1_Attrs()
        {
            // The default 20000F lies well inside the 0 to 3E+38 range. The Ohm unit and the label
            // are both taken from "DeviceModelResources" like the other texts in this file.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)1021),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(20000F),
                new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3E+38F),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "486798a6-948d-2a07-6153-756517fe1226", "Ohm", "UNIT"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_CoatingZEmpty_1_GlobalDep)),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingZEmpty", "272b1b48-777b-2e9f-8ade-79e3cef4db0e", "CoatingZEmpty", @"no description available"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }

        /// <summary>
        /// Builds the attributes for the high gain on electrode 2: a non-printable float with
        /// default 1, range 0 to 3E+38, dependency on STD_LockingState_1 and user level 4. Unlike
        /// the low-gain set for electrode 1, no NotPersistentAttribute is attached.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] MID_GainHighElectrode2_1_Attrs()
        {
            // Its entries, in order, match MID_GainLowElectrode1_1_Attrs except for that missing
            // NotPersistentAttribute, the HART number (815 against 812), the dependency class and
            // the label. Edits to the shared gain settings must therefore be made in both arrays.
            return new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[]
            {
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
                new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((short)815),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(@""),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1F),
                new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3E+38F),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute(@"6.4f"),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
                new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.MID_GainHighElectrode2_1_GlobalDep), @"STD_LockingState_1"),
                new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Gain high E2", "1c504e19-6d66-0c22-bc33-e896d0a7aac4", "Gain high E2", @"no description available"),
                new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute((global::CoDIA.Extension.Frameworks.DataObjects.DataObjectBase.UserLevelOption)4)
            };
        }
    }
}
