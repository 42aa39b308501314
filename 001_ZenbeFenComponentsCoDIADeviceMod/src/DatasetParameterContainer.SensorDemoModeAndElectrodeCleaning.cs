/*
 * Declares part of the dataset parameter container: four public data-object fields and twelve
 * private static factories. Each factory builds a new array of decorator attributes that describes
 * one device parameter. Each array holds the parameter's communication setting, default, range,
 * display format, unit, validation constraint, dependency wiring, label and user level, in a fixed
 * slot order. Dependency attributes name other parameters by string, and those strings match the
 * field names declared here, so the fields and factories are linked only by spelling. The
 * factories are private and static, so only code inside this class, across its partial
 * declarations, can call them.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.BasicDataTypes;
    using global::CoDIA.Extension.BasicDataTypes;
    using global::CoDIA.Extension.DataTypes;
    using global::CoDIA.Extension.Frameworks.DataObjects;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Events;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework.Data;
    using global::CoDIA.Extension.Frameworks.DataObjects.Constraints;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAndCommandBlocking;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.VTable;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Framework.DataObjects;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;

    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Named by string in the dependency attribute of the conductivity on/off parameter. The
        /// compiler does not check that string, so renaming this field leaves the dependency
        /// pointing at a name that no longer exists.
        /// </summary>
        public EDDEnumerated16DataObject MID_ConductivityAvailable_1;
        /// <summary>
        /// The dependency source named most often here. Nine of the twelve factories list
        /// "STD_LockingState_1". The three measured values (current difference potential, coating
        /// thickness and full-coil current) do not.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;
        /// <summary>
        /// Named, together with the locking state, only by the two ECC parameters: recovery time
        /// and polarity.
        /// </summary>
        public EDDBitEnumerated32DataObject STD_SWOptionActiveOverview_1;
        /// <summary>
        /// Named as a dependency only by the fixed density parameter, which is also the only one
        /// using dynamic default, range and unit attributes.
        /// </summary>
        public EDDEnumerated16DataObject SU_Density_1;
        /// <summary>
        /// Builds a measured voltage with a fixed volt unit. It has no default, range or
        /// dependency. It uses a validity user level instead of a plain user level, and a (true,
        /// false) readable-writable pair shared with the other measured values. The array size must
        /// equal the number of filled slots: a ninth assignment without raising 8 throws
        /// IndexOutOfRangeException, and an unfilled slot stays null.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_CurrentDifferencePotential_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            // The short passed here differs in every one of the twelve factories (831, 814, 837
            // and so on), so each parameter gets its own value.
            attrs[1] = new CommunicationConfigHARTAttribute(((short)(831)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[4] = new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "9becfdfb-b6e5-8644-6569-6378896080a7", "V", "UNIT");
            // The FloatMinMaxRule constraint with the same 1E-05F argument appears in every float
            // factory here. A new float parameter can copy it unchanged.
            attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "CurrentDifferencePotential", "a029546c-582b-04e8-1b65-2d2761651c66", "Current difference potential", "This value represents the voltage *between* the two measuring electrodes of the magmeter senor. It is the value at the present moment in time.");
            attrs[7] = new UserLevelValidityAttribute(3);
            return attrs;
        }
        /// <summary>
        /// Builds a gain setting with default 1, excluded from printing, and tied by dependency
        /// only to the locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_GainHighElectrode1_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new NotPrintableAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((short)(814)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantFloatDefaultAttribute(1);
            // 3E+38F is just under float.MaxValue (about 3.4028235E+38), so for a float the upper
            // bound is effectively open. The range starts at 0.
            attrs[4] = new ConstantRangeAttribute(((float)(0)), 3E+38F);
            attrs[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[7] = new DependencyAttribute(typeof(MID_GainHighElectrode1_1_GlobalDep), "STD_LockingState_1");
            attrs[8] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Gain high E1", "1c504e19-6d66-0c22-bc33-e795d0a7aac4", "Gain high E1", "no description available");
            attrs[9] = new UserLevelAttribute(4);
            return attrs;
        }
        /// <summary>
        /// Builds a string parameter with no label attribute. It is checked by regex instead of by
        /// a numeric range.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_TemperatureAssignable_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new NotPrintableAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((short)(837)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            // "^.{0,126}$" accepts 0 to 126 characters other than a newline. An empty string
            // passes and a 127-character string fails. Keep this count equal to the EDDStringSize
            // of 126 below, or the two limits disagree.
            attrs[3] = new ConstantStringValidationRegexAttribute("^.{0,126}$");
            attrs[4] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
            attrs[5] = new EDDStringSizeAttribute(126);
            attrs[6] = new DependencyAttribute(typeof(MID_TemperatureAssignable_1_GlobalDep), "STD_LockingState_1");
            attrs[7] = new UserLevelAttribute(4);
            return attrs;
        }
        /// <summary>
        /// Builds the electrode-cleaning recovery time in seconds. The default is 60 and the lower
        /// bound is 1, not 0. The format "6.0f" shows it without decimals, unlike the "6.4f" used
        /// by the other float parameters. It also carries a separate tooltip-style help text.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ECCRecoveryTime_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[13];
            attrs[0] = new CommunicationConfigHARTAttribute(((short)(782)));
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("MID_ECCRecoveryTime_1_1.html");
            attrs[3] = new ConstantFloatDefaultAttribute(60);
            attrs[4] = new ConstantRangeAttribute(((float)(1)), 3E+38F);
            attrs[5] = new ConstantEDDEditDisplayFormatAttribute("6.0f");
            attrs[6] = new ConstantUnitAttribute("DeviceModelResources", "Second_s", "64879daf-747d-383b-6137-404df4fa072e", "s", "UNIT");
            attrs[7] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            // Lists two dependency sources, so the dependency class is tied to both the locking
            // state and the software-option overview field.
            attrs[8] = new DependencyAttribute(typeof(MID_ECCRecoveryTime_1_GlobalDep), "STD_LockingState_1", "STD_SWOptionActiveOverview_1");
            // Same dataset affinity form as conductivity enable and fixed density, but with a
            // first argument of 3 where conductivity enable uses 1.
            attrs[9] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            attrs[10] = new ConstantLabelAttribute("DeviceModelResources", "ECCRecoveryTime", "b9eef810-0cec-b19c-b5ec-79392b2b4c74", "ECC recovery time", "recovery time after ECC Event (electrode cleaning circuitry)");
            attrs[11] = new ConstantHelpAttribute("DeviceModelResources", "ECCRecoveryTime_TT", "baed1711-e6f6-8ca4-ce9c-9f738c3e5993", "Define recovery time after electrode cleaning. During this time the current output values will be held at last valid value", "recovery time after ECC Event (electrode cleaning circuitry)");
            attrs[12] = new UserLevelAttribute(1, 2);
            return attrs;
        }
        /// <summary>
        /// Builds the conductivity on/off switch, with values taken from the OffOn_ENUM16 list and
        /// checked by EDDEnumValidationRule.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ConductivityEnable_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new CommunicationConfigHARTAttribute(((short)(839)));
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("MID_ConductivityEnable_1_1.html");
            // The default is a raw ushort code, not a named enum member. Changing the entries of
            // OffOn_ENUM16 therefore does not update this value.
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(33004)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // The only dependency here that names the conductivity-availability field, alongside
            // the locking state.
            attrs[6] = new DependencyAttribute(typeof(MID_ConductivityEnable_1_GlobalDep), "MID_ConductivityAvailable_1", "STD_LockingState_1");
            attrs[7] = new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
            attrs[8] = new ConstantLabelAttribute("DeviceModelResources", "ConductivityMeasurement", "3b526c6b-7388-7dbf-b1f6-c6b8d58cebda", "Conductivity measurement", "turn the conductivity measurement on/off");
            attrs[9] = new UserLevelAttribute(1, 2);
            return attrs;
        }
        /// <summary>
        /// Builds the demo-mode noise factor. Its label defines 0.01 as 1%, so the default 0.001
        /// means 0.1% relative noise.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_DemoModeNoiseLevel_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new NotPrintableAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((short)(875)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantFloatDefaultAttribute(0.001F);
            // Unlike the gains and sensor values, this range runs from -3E+38F to 3E+38F, so
            // negative factors pass the range check.
            attrs[4] = new ConstantRangeAttribute(-3E+38F, 3E+38F);
            attrs[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[7] = new DependencyAttribute(typeof(MID_DemoModeNoiseLevel_1_GlobalDep), "STD_LockingState_1");
            attrs[8] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DemoModeNoiseLevel", "89515849-7871-fae1-0269-273a210e262d", "DemoModeNoiseLevel", "Factor for setting the relative noise level of the measuring values which are simulated in demo mode, No Unit -> 0.01 = 1%");
            // Level 5 is shared by the three demo-mode factories and by no other factory here.
            attrs[9] = new UserLevelAttribute(5);
            return attrs;
        }
        /// <summary>
        /// Builds the fixed density used, according to its label, for mass flow when no external
        /// density input is used. It is the only factory that uses Dynamic default, range and unit
        /// attributes instead of Constant ones. Its default is 1000, with a range from 0.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_FixedDensity_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
            attrs[0] = new CommunicationConfigHARTAttribute(((short)(852)));
            attrs[1] = new ConstantHelpLinkAttribute("MID_FixedDensity_1_1.html");
            attrs[2] = new DynamicFloatDefaultAttribute(1000);
            attrs[3] = new DynamicRangeAttribute(((float)(0)), 3E+38F);
            attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[6] = new DynamicUnitAttribute("DeviceModelResources", "_unit", "67815c95-957b-547e-2845-021c31292d33", "unit", "UNIT");
            // Naming SU_Density_1 first adds it as a dependency source beside the locking state.
            attrs[7] = new DependencyAttribute(typeof(MID_FixedDensity_1_GlobalDep), "SU_Density_1", "STD_LockingState_1");
            attrs[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
            attrs[9] = new ConstantLabelAttribute("DeviceModelResources", "FixedDensity", "b8f60105-1b9f-2e0c-4666-4d78805f4c68", "Fixed density", "fixed density is used to calculate mass flow when no external input density is used");
            attrs[10] = new UserLevelAttribute(1, 2);
            return attrs;
        }
        /// <summary>
        /// Same shape as the current difference potential: a measured value with the (true, false)
        /// readable-writable pair, a fixed unit (mm here), a validity user level, and no default,
        /// range or dependency. It is additionally excluded from printing.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_CoatingThickness_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];
            attrs[0] = new DeviceReadableWritableAttribute(true, false);
            attrs[1] = new NotPrintableAttribute();
            attrs[2] = new CommunicationConfigHARTAttribute(((short)(1027)));
            attrs[3] = new ConstantHelpLinkAttribute("");
            attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[5] = new ConstantUnitAttribute("DeviceModelResources", "milliMeter_mm", "428a9499-8b82-3049-7563-3e57846c1226", "mm", "UNIT");
            attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingThickness", "37386d6b-4666-ec0d-326e-0b1d36a2eaf7", "CoatingThickness", "no description available");
            attrs[8] = new UserLevelValidityAttribute(4);
            return attrs;
        }
        /// <summary>
        /// Builds the ECC polarity selector from ECCPolarity_ENUM16, again with a raw ushort
        /// default (497) that is not tied to the enum by the compiler. Its user-level pair is (1,
        /// 4), where the recovery time uses (1, 2).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_ECCPolarity_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];
            attrs[0] = new CommunicationConfigHARTAttribute(((short)(783)));
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("MID_ECCPolarity_1_1.html");
            // If this code is not an entry of ECCPolarity_ENUM16, the default itself may fail
            // EDDEnumValidationRule.
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(497)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(ECCPolarity_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new DependencyAttribute(typeof(MID_ECCPolarity_1_GlobalDep), "STD_LockingState_1", "STD_SWOptionActiveOverview_1");
            attrs[7] = new ConstantLabelAttribute("DeviceModelResources", "ECCPolarity", "affb079b-a685-003a-2c63-262a5552749d", "ECC Polarity", "Selector for the polarity of ECC-Impulse (electrode cleaning circuitry)");
            attrs[8] = new ConstantHelpAttribute("DeviceModelResources", "ECCPolarity_TT", "c7fb0200-d345-2a1b-4549-31495f668289", "Select the polarity of the electrode cleaning circuit", "Selector for the polarity of ECC-Impulse (electrode cleaning circuitry)");
            attrs[9] = new UserLevelAttribute(1, 4);
            return attrs;
        }
        /// <summary>
        /// Builds the full-coil current value. It is the only factory here with
        /// NotPersistentAttribute and the only one using U16MinMaxRule. That rule is passed without
        /// the float argument the float rules take. There is no unit, format, default or
        /// dependency.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_CurrentFullCoil_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[8];
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new DeviceReadableWritableAttribute(true, false);
            attrs[2] = new NotPrintableAttribute();
            attrs[3] = new CommunicationConfigHARTAttribute(((short)(824)));
            attrs[4] = new ConstantHelpLinkAttribute("");
            attrs[5] = new ConstraintAttribute(typeof(U16MinMaxRule));
            attrs[6] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Curr. full coil", "eced736a-721c-c714-2f4e-f0caadebe416", "Curr. full coil", "no description available");
            attrs[7] = new UserLevelValidityAttribute(4);
            return attrs;
        }
        /// <summary>
        /// Builds the simulated demo-mode velocity in m/s with default 1. Like the noise level, its
        /// range allows negative values.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_DemoModeVelocity_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
            attrs[0] = new NotPrintableAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((short)(876)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            attrs[3] = new ConstantFloatDefaultAttribute(1);
            attrs[4] = new ConstantRangeAttribute(-3E+38F, 3E+38F);
            attrs[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[6] = new ConstantUnitAttribute("DeviceModelResources", "Meter_per_Second_m/s", "537890a2-8f77-344a-7b64-34637f128623", "m/s", "UNIT");
            attrs[7] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[8] = new DependencyAttribute(typeof(MID_DemoModeVelocity_1_GlobalDep), "STD_LockingState_1");
            attrs[9] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DemoModeVolumeFlow", "2f2d5c64-6058-e71a-3d73-0ce53b0e3c05", "DemoModeVolumeFlow", "Velocity value which is simulated in demo mode.");
            attrs[10] = new UserLevelAttribute(5);
            return attrs;
        }
        /// <summary>
        /// Builds the simulated temperature-sensor resistance in Ohm. The default is 11000, within
        /// a range starting at 0, so unlike the other two demo-mode floats it excludes negative
        /// values.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] MID_DemoModeTemperatureSensor_1_Attrs() {
            DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];
            attrs[0] = new NotPrintableAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(((short)(727)));
            attrs[2] = new ConstantHelpLinkAttribute("");
            // 11000 is within the 0 to 3E+38F range on the next line, so the default passes its
            // own range check.
            attrs[3] = new ConstantFloatDefaultAttribute(11000);
            attrs[4] = new ConstantRangeAttribute(((float)(0)), 3E+38F);
            attrs[5] = new ConstantEDDEditDisplayFormatAttribute("6.4f");
            attrs[6] = new ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "c2e8efd4-efc8-a5a4-767a-756965488196", "Ohm", "UNIT");
            attrs[7] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[8] = new DependencyAttribute(typeof(MID_DemoModeTemperatureSensor_1_GlobalDep), "STD_LockingState_1");
            attrs[9] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DemoModeTemperatureSensor", "93c6bcc3-9fc9-4393-84cd-6fbec08e8948", "DemoModeTemperatureSensor", "Resistance value of the temperatur sensor (PT100, PT1000)  which is simulated in demo mode.");
            attrs[10] = new UserLevelAttribute(5);
            return attrs;
        }
    }
}
