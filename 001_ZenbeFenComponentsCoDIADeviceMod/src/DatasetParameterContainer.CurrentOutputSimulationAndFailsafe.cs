/*
 * Declares the public data-object fields for a group of current-output, damping, simulation and
 * locking parameters. It also provides static factories that each build a fresh array of decorator
 * attributes describing one parameter: HART communication setting, help link, default, range or
 * enumeration, display format, unit, validation rule, dependencies, refresh targets, dataset
 * affinity, label and user level. The factories take no arguments and share no state. Parameters
 * refer to one another by name strings in DependencyAttribute and RefreshParametersAttribute, so
 * renaming a field means updating every string that mentions it. Every factory that declares a
 * dependency lists STD_LockingState_1 among the names.
 */
using System;

using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    #region Container

    public partial class DatasetParameterContainer
	: DataObjectContainerBase
    {
        #region Instantiations

        /// <summary>
        /// 32-bit integer object, named in the dependency list of CO_OperatingMode_1 and of no
        /// other factory here.
        /// </summary>
        public EDDI32DataObject LocalUserLevel;
        /// <summary>
        /// Named together with CO_TauDamping_1 in the refresh list built by CO_TauDamping_1_Attrs.
        /// </summary>
        public EDDFloatDataObject CO_MapDamping_1;
        /// <summary>
        /// Named as a dependency of CO_PowerOnValue_1, next to CO_OperatingMode_1 and the locking
        /// state.
        /// </summary>
        public EDDEnumerated16DataObject CO_PowerOnMode_1;
        /// <summary>
        /// Named as a dependency by the simulation-mode and low-trim factories, and as the refresh
        /// target of the operating mode.
        /// </summary>
        public EDDEnumerated16DataObject CO_AdjustMode_1;
        /// <summary>
        /// Named as a dependency by the failsafe value, operating mode, damping and failsafe mode
        /// factories.
        /// </summary>
        public EDDEnumerated16DataObject CO_InputSelector_1;
        /// <summary>
        /// Named as the refresh target of CO_SimulationMode_1.
        /// </summary>
        public EDDFloatDataObject CO_SimulationValue_1;
        /// <summary>
        /// Named as a dependency of CO_TrimValueLo_1, together with CO_AdjustMode_1 and the locking
        /// state.
        /// </summary>
        public EDDEnumerated16DataObject CO_SimulationMode_1;
        /// <summary>
        /// Named as a dependency by the failsafe value, power-on value, damping and failsafe mode
        /// factories.
        /// </summary>
        public EDDEnumerated16DataObject CO_OperatingMode_1;
        /// <summary>
        /// Lists itself, alongside CO_MapDamping_1, in the refresh list of its own attribute
        /// factory.
        /// </summary>
        public EDDFloatDataObject CO_TauDamping_1;
        /// <summary>
        /// Named as a dependency of CO_FailsafeValue_1.
        /// </summary>
        public EDDEnumerated16DataObject CO_FailsafeMode_1;
        /// <summary>
        /// Bit-enumerated rather than plain enumerated; it is the one name shared by every
        /// dependency list in this container part.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;
        
        #endregion

        /// <summary>
        /// Simulation switch: a 16-bit enumeration whose allowed values come from the fixed
        /// OffOn_ENUM16 list and are checked by EDDEnumValidationRule. Its dependency type receives
        /// the adjust mode and locking state, and a change names CO_SimulationValue_1 for refresh.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_SimulationMode_1_Attrs()
        {
            // A new array is allocated on every call, so a caller that alters the returned array
            // does not affect later calls.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(185)),
                new ConstantHelpLinkAttribute("CO_SimulationMode_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)(33004)),
                new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(CO_SimulationMode_1_GlobalDep),
                    new string[] { "CO_AdjustMode_1","STD_LockingState_1" }),
                new RefreshParametersAttribute(new string[] { "CO_SimulationValue_1" }),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "SimulationCurrentOutputX_1", "37466114-df00-9cb2-98e1-cebcfaebe10a",
                                        "Simulation current output 1",
                                        "(Off) if simulation is off, (On) if simulation is active."),
                new ConstantHelpAttribute("DeviceModelResources", 
                  "SimulationCurrentOutputX_TT", "12563e39-f9e1-a287-c3f1-c3eef8d3ee11",
                                        "Switch the simulation of the current output on and off",
                                        "(Off) if simulation is off, (On) if simulation is active."),
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Hidden failsafe current. It has a dynamic default of 22.5 and a dynamic range spanning
        /// the whole Single range, so the bounds that actually apply depend on runtime values. The
        /// unit is also dynamic, keyed by "_unit". With format "6.2f" the default displays as "
        /// 22.50" (width 6, two decimals). Its dependency type receives four names: failsafe mode,
        /// input selector, operating mode and locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_FailsafeValue_1_Attrs()
        {
            // The DatasetAffinityAttribute entry uses affinity 3, shared by every factory here
            // except the correction gain and offset, which use 1.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(179)),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("CO_FailsafeValue_1_1.html"),
                new DynamicFloatDefaultAttribute(22.5F),
                new DynamicRangeAttribute(Single.MinValue, Single.MaxValue),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new DynamicUnitAttribute("DeviceModelResources", "_unit", "63878a67-7f82-5164-8354-1f1d280c254b", "unit", "UNIT"),
                new DependencyAttribute(typeof(CO_FailsafeValue_1_GlobalDep),
                    new string[] { "CO_FailsafeMode_1","CO_InputSelector_1","CO_OperatingMode_1","STD_LockingState_1" }),
                new DatasetAffinityAttribute((short)(3), 
                    _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "FailureCurrent", "8de0f706-08f9-9812-614d-60697b7e778a",
                                        "Failure current",
                                        "Custom failsafe value"),
                new ConstantHelpAttribute("DeviceModelResources", 
                  "FailureCurrent_TT", "acec0d0d-f3dd-61a4-8383-706f8b696f67",
                                        "Enter current output value in alarm condition",
                                        "Custom failsafe value"),
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Hidden operating mode. Unlike the simulation and failsafe modes, it uses
        /// DynamicEDDEnumeratedListAttribute, so its offered choices can vary at runtime;
        /// EDDEnumValidationRule still checks the stored value. It is the only factory here whose
        /// dependency list names LocalUserLevel, and a change names CO_AdjustMode_1 for refresh.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_OperatingMode_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(184)),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("CO_OperatingMode_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)(32780)),
                new DynamicEDDEnumeratedListAttribute(typeof(CurrentOperatingMode_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(CO_OperatingMode_1_GlobalDep),
                    new string[] { "CO_InputSelector_1","LocalUserLevel","STD_LockingState_1" }),
                new RefreshParametersAttribute(new string[] { "CO_AdjustMode_1" }),
                new DatasetAffinityAttribute((short)(3), 
                    _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "CurrentSpan", "a6ecd205-918b-2412-6153-836e875c869c",
                                        "Current span",
                                        "Operating mode (current range) 4-20mA, 4-20mA NAMUR, etc."),
                new ConstantHelpAttribute("DeviceModelResources", 
                  "CurrentSpan_TT", "b8c70cf5-d9bd-0250-35a6-757b69788180",
                                        "Select current range for process value output and upper/lower level for alarm signal",
                                        "Operating mode (current range) 4-20mA, 4-20mA NAMUR, etc."),
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Hidden power-on current. It follows the same pattern as the failsafe value (dynamic
        /// default, full-Single dynamic range, dynamic unit), but its help link is an empty string
        /// and it has no ConstantHelpAttribute. The default 3.59 displays as "  3.59" with "6.2f".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_PowerOnValue_1_Attrs()
        {
            // Its dependency type receives the operating mode, the power-on mode and the locking
            // state.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(196)),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute(""),
                new DynamicFloatDefaultAttribute(3.59F),
                new DynamicRangeAttribute(Single.MinValue, Single.MaxValue),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new DynamicUnitAttribute("DeviceModelResources", "_unit", "53815c95-9585-5a7d-2853-0d2519173034", "unit", "UNIT"),
                new DependencyAttribute(typeof(CO_PowerOnValue_1_GlobalDep),
                    new string[] { "CO_OperatingMode_1","CO_PowerOnMode_1","STD_LockingState_1" }),
                new DatasetAffinityAttribute((short)(3), 
                    _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "StartUpCurrent", "b0e80302-01f9-f540-5585-6e807c5d6370",
                                        "Start-up current",
                                        "Custom startup value for output current"),
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Output current read from the device. It has device read/write flags (true, false), a
        /// HART setting carrying an extra true flag, a constant default of 3.59 and a fixed mA
        /// unit. It has no range, dependency or refresh attribute, and uses
        /// UserLevelValidityAttribute(1) instead of UserLevelAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_OutValue_1_Attrs()
        {
            // The attribute set matches CO_MeasuredValue_1_Attrs except for the default and the
            // HART number.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute((short)(174), true),
                new ConstantHelpLinkAttribute("CO_OutValue_1_1.html"),
                new ConstantFloatDefaultAttribute((Single)(3.59F)),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstantUnitAttribute("DeviceModelResources", 
                  "mA_mA", "4d538aa3-610a-d0f0-f136-12ec04021924",
                                "mA", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "OutputCurrentX_1", "beccb4b7-7c9b-3951-7784-56806b6975a2",
                                        "Output current 1",
                                        "Most recent output current (prior to adjustment)"),
                new UserLevelValidityAttribute(1)
            };
        }

        /// <summary>
        /// Low trim value. It is the only factory here with NotPersistentAttribute, and it uses a
        /// single-argument UserLevelAttribute(3). The constant range 3 to 5 mA contains the default
        /// 4, which displays as "  4.00" with "6.2f".
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_TrimValueLo_1_Attrs()
        {
            // Its dependency type receives the adjust mode, the simulation mode and the locking
            // state, so the latter two decide when trimming is relevant.
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPersistentAttribute(),
                new CommunicationConfigHARTAttribute((short)(188)),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute(""),
                new ConstantFloatDefaultAttribute((Single)(4F)),
                new ConstantRangeAttribute(3F, 5F),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstantUnitAttribute("DeviceModelResources", 
                  "mA_mA", "536e9a95-5169-3e32-f633-0704f8f61034",
                                "mA", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute(typeof(CO_TrimValueLo_1_GlobalDep),
                    new string[] { "CO_AdjustMode_1","CO_SimulationMode_1","STD_LockingState_1" }),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "TrimValueLow", "a6e9e796-8c57-2435-747e-7d5671587a90",
                                        "Trim value low",
                                        "Lower trim value for adjustment (around 4mA)"),
                new UserLevelAttribute(3)
            };
        }

        /// <summary>
        /// Correction gain without a unit or label attribute. The constant range is -2 to 2 and the
        /// default is 1. Format "6.3f" renders the lower bound as "-2.000", exactly six characters.
        /// It uses dataset affinity 1 rather than 3, and its dependency list contains only the
        /// locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_CorrGain_1_Attrs()
        {
            // The user level here is (1, 3), the same as the correction offset, while most other
            // visible parameters use (1, 2).
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(191)),
                new ConstantHelpLinkAttribute(""),
                new ConstantFloatDefaultAttribute((Single)(1F)),
                new ConstantRangeAttribute(-2F, 2F),
                new ConstantEDDEditDisplayFormatAttribute("6.3f"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute(typeof(CO_CorrGain_1_GlobalDep),
                    new string[] { "STD_LockingState_1" }),
                new DatasetAffinityAttribute((short)(1), 
                    _String_UpDownloadDatasetParameter),
                new UserLevelAttribute(1, 3)
            };
        }

        /// <summary>
        /// Measured current read from the device. It has the same read/write flags, HART flag,
        /// fixed mA unit and UserLevelValidityAttribute as the output current, but no default
        /// attribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_MeasuredValue_1_Attrs()
        {
            // It has no dependency or range attribute, so only FloatMinMaxRule constrains the
            // value.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute((short)(182), true),
                new ConstantHelpLinkAttribute("CO_MeasuredValue_1_1.html"),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstantUnitAttribute("DeviceModelResources", 
                  "mA_mA", "448397ab-8569-0250-5d67-fe0a18080923",
                                "mA", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "MeasuredCurrentX_1", "adaefa06-15f0-9286-b9ba-995989808889",
                                        "Measured current 1",
                                        "Effective current measured at outupt of IO module (including adjustment)"),
                new UserLevelValidityAttribute(1)
            };
        }

        /// <summary>
        /// Hidden damping time constant in seconds. The constant range is 0 to 999.9 and the
        /// default is 1. Format "6.1f" shows the upper bound as " 999.9" and the default as "
        /// 1.0". Its dependency type receives the input selector, operating mode and locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_TauDamping_1_Attrs()
        {
            // A change names both CO_MapDamping_1 and CO_TauDamping_1 itself for refresh.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(177)),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("CO_TauDamping_1_1.html"),
                new ConstantFloatDefaultAttribute((Single)(1F)),
                new ConstantRangeAttribute(0F, 999.9F),
                new ConstantEDDEditDisplayFormatAttribute("6.1f"),
                new ConstantUnitAttribute("DeviceModelResources", 
                  "Second_s", "5c898a67-7f7d-d0f0-f622-13da04031428",
                                "s", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute(typeof(CO_TauDamping_1_GlobalDep),
                    new string[] { "CO_InputSelector_1","CO_OperatingMode_1","STD_LockingState_1" }),
                new RefreshParametersAttribute(new string[] { "CO_MapDamping_1", "CO_TauDamping_1" }),
                new DatasetAffinityAttribute((short)(3), 
                    _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "DampingOutputX", "bef800de-5e85-0942-6f85-687a4e4686a3",
                                        "Damping output",
                                        "Time constant [sec] for damping input value"),
                new ConstantHelpAttribute("DeviceModelResources", 
                  "DampingOutput_TT", "c4f4ecb7-d34e-325e-678b-814253788898",
                                        "Set reaction time for output signal to fluctuations in the measured value",
                                        "Time constant [sec] for damping input value"),
                new UserLevelAttribute(1, 2)
            };
        }

        /// <summary>
        /// Correction offset in mA. The constant range is -5 to 5 and there is no default
        /// attribute. Like the correction gain, it uses dataset affinity 1, user level (1, 3) and a
        /// dependency list containing only the locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_CorrOffset_1_Attrs()
        {
            // Format "6.3f" renders the bounds as "-5.000" and " 5.000".
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(192)),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute(-5F, 5F),
                new ConstantEDDEditDisplayFormatAttribute("6.3f"),
                new ConstantUnitAttribute("DeviceModelResources", 
                  "mA_mA", "53968a67-7f77-12f0-e530-1009f1fb0a32",
                                "mA", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute(typeof(CO_CorrOffset_1_GlobalDep),
                    new string[] { "STD_LockingState_1" }),
                new DatasetAffinityAttribute((short)(1), 
                    _String_UpDownloadDatasetParameter),
                new UserLevelAttribute(1, 3)
            };
        }

        /// <summary>
        /// Hidden failsafe mode, a 16-bit enumeration drawn from the fixed
        /// CurrentFailSafeMode_ENUM16 list and checked by EDDEnumValidationRule. Its dependency
        /// names match those of the damping time constant. CO_FailsafeValue_1 lists this mode among
        /// its own dependencies, so a change here is visible to that value's dependency type.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CO_FailsafeMode_1_Attrs()
        {
            // The default is supplied as a raw ushort, like the other enumerated parameters here,
            // rather than as a named member of the list type.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)(178)),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("CO_FailsafeMode_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)(32962)),
                new ConstantEDDEnumeratedListAttribute(typeof(CurrentFailSafeMode_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(CO_FailsafeMode_1_GlobalDep),
                    new string[] { "CO_InputSelector_1","CO_OperatingMode_1","STD_LockingState_1" }),
                new DatasetAffinityAttribute((short)(3), 
                    _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", 
                  "FailureMode", "b9c6f88b-9285-f540-4868-686c847b6a72",
                                        "Failure mode",
                                        "Failsafe mode (min, max, actual, hold, custom value)"),
                new ConstantHelpAttribute("DeviceModelResources", 
                  "FailureModeOutputs_TT", "92ede10d-f3ab-a5ab-bdea-c7cc885c5793",
                                        "Define output behavior in alarm condition",
                                        "Failsafe mode (min, max, actual, hold, custom value)"),
                new UserLevelAttribute(1, 2)
            };
        }
    }

    #endregion // Container
}
