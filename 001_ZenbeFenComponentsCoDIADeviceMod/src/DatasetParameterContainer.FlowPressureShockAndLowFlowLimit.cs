/*
 * Builds the attribute arrays for ten float parameters of the partial container class: pressure
 * shock suppression, the scale and offset of measured values #1 to #3, copies of the 5th and 6th
 * output values, and the low flow cut-off on value. Each private static method allocates an array
 * of a fixed length, fills every slot from index 0 upward with newly constructed attribute
 * objects, and returns it, so every call yields a fresh array and no method depends on another
 * having run first. The only state they share is the string field passed to each
 * DatasetAffinityAttribute. The methods differ in which attributes they include, so array lengths
 * run from 10 to 13 and the same attribute kind sits at different indices in different methods.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using System.Security;
    using System.Security.Cryptography;

    public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
    {
    /// <summary>
    /// Returns twelve attributes for the pressure shock suppression parameter: a 0 to 100 range in
    /// seconds, a one-decimal display format, dependencies on the flow monitoring selector and the
    /// locking state, dataset affinity 3, and a label plus help text.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_PressureShockSuppression_1_Attrs()
    {
        // The array length must equal the number of assignments below. If an attribute is added
        // without raising the length, the new assignment throws IndexOutOfRangeException. If the
        // length is raised without filling the slot, the array is returned with a null entry.
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[12];
        // Each method passes a different short value to this attribute: 311 here, then 332, 337,
        // 323, 331, 336, 322, 330, 335 and 317 further down.
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(311)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_PressureShockSuppression_1_1.html");
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 100F);
        // Reads as a printf-style format, width 6 with one decimal place, so 2.5 would show as "
        // 2.5" (six characters). All other methods in this file use "6.4f".
        attributes[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.1f");
        attributes[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Second_s", "cff5ddcf-eee3-3934-6f90-5e7b6d7c8a9d", "s", "UNIT");
        // Every method in this file attaches FloatMinMaxRule with the same single argument,
        // 1E-05F, passed in an object array.
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        // Pairs the nested dependency type with the names of the two parameters it is declared
        // against. The names are plain strings, so a renamed parameter elsewhere is not caught by
        // the compiler here.
        attributes[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_PressureShockSuppression_1_GlobalDep), new string[] {
                    "FLOW_FlowMonitoringSelector_1",
                    "STD_LockingState_1"});
        // Affinity 3 appears only here and in the low flow limit. The scale and offset methods use
        // 1, and the two output-value copies carry no affinity attribute.
        attributes[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
        // Arguments are the resource set, the resource key, an identifier, the English label text
        // and a description; here the description is the placeholder "no description available".
        attributes[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "PressureShockSuppression", "335a632d-3c65-eb2e-1074-54366934dd0e", "Pressure shock suppression", "no description available");
        // ConstantHelpAttribute appears only in this method and in FLOW_LowFlowLimit_1_Attrs; the
        // other eight rely on the label and help link alone.
        attributes[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "PressureShockSupression_TT", "26583441-5f33-110d-566d-435c3224470d", "Enter time frame for signal suppression (= active pressure shock suppression)", "no description available");
        // UserLevelAttribute(1, 2) is used by eight of the ten methods; the two output-value
        // copies use UserLevelValidityAttribute(1) instead.
        attributes[11] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Eleven attributes for the measured value #3 scale: a constant default of 1, a non-negative
    /// range, and dependencies on conductivity availability and the locking state. It has no unit
    /// attribute, unlike the matching offset.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out3Scale_1_Attrs()
    {
        // Eleven slots: the scale layout of ten plus the NotVisibleAttribute that the #1 and #2
        // scales lack.
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(332)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out3Scale_1_1.html");
        // The default of 1 lies inside the 0 to 3.4E+38 range on the next line. A scale of 1
        // combined with an offset left at its own starting value describes a measured value passed
        // through unscaled.
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1F);
        // 3.4E+38F is slightly below float.MaxValue (about 3.4028235E+38), so this upper bound
        // differs from the float.MaxValue used by the dynamic range in the low flow limit.
        attributes[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3.4E+38F);
        // Four decimals at width 6, so the default 1 would show as "1.0000".
        attributes[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        // Both #3 methods depend on MID_ConductivityAvailable_1 in addition to the locking state;
        // the #1 and #2 methods list only the locking state.
        attributes[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out3Scale_1_GlobalDep), new string[] {
                    "MID_ConductivityAvailable_1",
                    "STD_LockingState_1"});
        attributes[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
        attributes[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ConductivityFactor", "b1ea0ad2-edba-9b90-d386-615b7b7e4088", "Conductivity factor", "Scale of measured value #3");
        attributes[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Offset counterpart of FLOW_Out3Scale_1_Attrs. It has no default attribute and a range
    /// symmetric around zero, and it carries a constant S/m unit where the scale has none.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out3Offset_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(337)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out3Offset_1_1.html");
        // The offset range is ±3.4E+38, so negative offsets are allowed, while scales are bounded
        // below by 0.
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-3.4E+38F, 3.4E+38F);
        attributes[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[5] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "Siemens_per_Meter_S/m", "549590aa-7f3e-2d34-298d-ec0c17c8f225", "S/m", "UNIT");
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        // Declares the same two dependency names as the #3 scale, each with its own nested
        // dependency type.
        attributes[7] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out3Offset_1_GlobalDep), new string[] {
                    "MID_ConductivityAvailable_1",
                    "STD_LockingState_1"});
        attributes[8] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
        attributes[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ConductivityOffset", "c1e40c06-f0eb-5fb0-9afb-6b4a8d6d4b77", "Conductivity offset", "Offset of measured value #3");
        attributes[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Eleven attributes for the corrected conductivity copy of the 6th output. The layout differs
    /// from the scale and offset methods: it starts with a readable/writable attribute and uses
    /// dynamic default and unit attributes. It has no range, no dataset affinity and no
    /// locking-state dependency.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out6Value_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
        // DeviceReadableWritableAttribute appears only in this method and in
        // FLOW_Out5Value_1_Attrs, and in both it takes index 0, shifting the HART attribute to
        // index 1.
        attributes[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
        // Only the two output-value copies pass a second argument, true, to the HART attribute;
        // the other eight call the single-argument form.
        attributes[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(323)), true);
        attributes[2] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out6Value_1_1.html");
        // Dynamic rather than constant default, with the same starting value 1 that the scale
        // parameters use as a constant default.
        attributes[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(1F);
        attributes[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        // The unit is declared through a dynamic unit attribute with the placeholder key "_unit"
        // instead of a fixed symbol such as S/m.
        attributes[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "4d97999f-9436-1726-f837-1f2318fa03ef", "unit", "UNIT");
        // Depends on the conductivity value and the conductivity enable parameter, and not on the
        // locking state.
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out6Value_1_GlobalDep), new string[] {
                    "SU_Conductivity_1",
                    "MID_ConductivityEnable_1"});
        attributes[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CorrectedConductivity", "89f008f0-02ba-9b8a-d7f3-e3c47b7e3f79", "Corrected conductivity", "Copy of the measured value provided by the 6th output");
        // Uses UserLevelValidityAttribute with one argument where the other methods use
        // UserLevelAttribute(1, 2).
        attributes[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1);
        return attributes;
    }
    /// <summary>
    /// Ten attributes for the measured value #2 scale, with the same content as the #3 scale minus
    /// NotVisibleAttribute. Every later attribute therefore sits one index lower: the help link at
    /// 1, the default at 2, and so on.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out2Scale_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(331)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out2Scale_1_1.html");
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1F);
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3.4E+38F);
        attributes[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        // The #1 and #2 scale and offset methods each list only STD_LockingState_1 as a dependency
        // name.
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out2Scale_1_GlobalDep), new string[] {
                    "STD_LockingState_1"});
        attributes[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MassFlowFactor", "a9d905fb-fe57-272b-538b-702c84794d58", "Mass flow factor", "Scale of measured value #2");
        attributes[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Offset of measured value #2: the same ten-slot layout as the #2 scale, with the default
    /// attribute replaced by a constant kg/s unit at index 4.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out2Offset_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(336)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out2Offset_1_1.html");
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-3.4E+38F, 3.4E+38F);
        attributes[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        // The key and the displayed symbol both carry the unit text, here kg/s. The #1 offset uses
        // m³/s and the #3 offset S/m.
        attributes[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "kiloGram_per_Second_kg/s", "549590aa-7f3e-2d4c-614f-600c17c7f225", "kg/s", "UNIT");
        attributes[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out2Offset_1_GlobalDep), new string[] {
                    "STD_LockingState_1"});
        attributes[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MassFlowOffset", "9ae1fd00-07f9-f83d-3f79-70595e764585", "Mass flow offset", "Offset of measured value #2");
        attributes[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Parallel to FLOW_Out6Value_1_Attrs for the 5th output's temperature copy. The eleven slots
    /// follow the same order, and only the HART value, the dependency names and the label differ.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out5Value_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
        attributes[0] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false);
        attributes[1] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(322)), true);
        attributes[2] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out5Value_1_1.html");
        attributes[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(1F);
        attributes[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        attributes[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "4d97999f-9436-1726-f737-1f2318fa03ef", "unit", "UNIT");
        // Depends on the temperature value and the temperature sensor type parameter; like the 6th
        // output copy it lists no locking state.
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out5Value_1_GlobalDep), new string[] {
                    "SU_Temperature_1",
                    "MID_TemperatureSensorType_1"});
        // The description names the 5th output, matching the method name; the label key and text
        // are "Temperature".
        attributes[9] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Temperature", "b8e6998c-8c57-2732-5785-6d4b8a6b4d8a", "Temperature", "Copy of the measured value provided by the 5th output");
        attributes[10] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1);
        return attributes;
    }
    /// <summary>
    /// Ten attributes for the measured value #1 scale, slot for slot the same layout as
    /// FLOW_Out2Scale_1_Attrs with its own HART value, help link and label.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out1Scale_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(330)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out1Scale_1_1.html");
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantFloatDefaultAttribute(1F);
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(0F, 3.4E+38F);
        attributes[4] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out1Scale_1_GlobalDep), new string[] {
                    "STD_LockingState_1"});
        attributes[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "VolumeFlowFactor", "bfbcf1ef-01c6-9934-6184-72537d504181", "Volume flow factor", "Scale of measured value #1");
        attributes[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Offset of measured value #1, laid out like FLOW_Out2Offset_1_Attrs.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_Out1Offset_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[10];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(335)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_Out1Offset_1_1.html");
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(-3.4E+38F, 3.4E+38F);
        attributes[3] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        // The key and symbol contain the non-ASCII character ³, so the source file's encoding must
        // keep it intact for the strings to stay equal to their resource entries.
        attributes[4] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantUnitAttribute("DeviceModelResources", "cubicMeterPerSecond_m³/s", "549590aa-7f3e-2d4e-1a4f-600c17c6f225", "m³/s", "UNIT");
        attributes[5] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_Out1Offset_1_GlobalDep), new string[] {
                    "STD_LockingState_1"});
        attributes[7] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "VolumeFlowOffset", "baf2e6f2-08f8-5eb1-4887-695b856f1b7a", "Volume flow offset", "Offset of measured value #1");
        attributes[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    /// <summary>
    /// Thirteen attributes, the most in this file, for the low flow cut-off on value. The default,
    /// range and unit are all dynamic, and a dependency list names 29 parameters.
    /// </summary>
    private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] FLOW_LowFlowLimit_1_Attrs()
    {
        global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attributes = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[13];
        attributes[0] = new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(((short)(317)));
        attributes[1] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute();
        attributes[2] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("FLOW_LowFlowLimit_1_1.html");
        // Dynamic default with starting value 0, where the scales start from a constant 1.
        attributes[3] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(0F);
        // Unlike the constant ±3.4E+38 ranges above, this range starts at the full float extent,
        // float.MinValue to float.MaxValue, through a dynamic range attribute.
        attributes[4] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(float.MinValue, float.MaxValue);
        attributes[5] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f");
        attributes[6] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), new object[] {
                    1E-05F});
        // Dynamic unit with the same placeholder key "_unit" as the two output-value copies.
        attributes[7] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "62815c95-9581-5a7d-094d-2d2e0f1f3128", "unit", "UNIT");
        // The 29 names are the corrected volume flow, flow monitoring selector, mass flow, locking
        // state and volume flow parameters, plus 24 user factor and offset parameters. The 24 are
        // the three flow kinds (corrected volume, mass, volume) times four time bases (second,
        // minute, hour, day) times factor and offset.
        attributes[8] = new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(FLOW_LowFlowLimit_1_GlobalDep), new string[] {
                    "SU_CorrVolumeFlow_1",
                    "FLOW_FlowMonitoringSelector_1",
                    "SU_MassFlow_1",
                    "STD_LockingState_1",
                    "SU_UserCorrVolumeFlowPerDayFact_1",
                    "SU_UserCorrVolumeFlowPerDayOff_1",
                    "SU_UserCorrVolumeFlowPerHourFact_1",
                    "SU_UserCorrVolumeFlowPerHourOff_1",
                    "SU_UserCorrVolumeFlowPerMinuteFact_1",
                    "SU_UserCorrVolumeFlowPerMinuteOff_1",
                    "SU_UserCorrVolumeFlowPerSecondFact_1",
                    "SU_UserCorrVolumeFlowPerSecondOff_1",
                    "SU_UserMassFlowPerDayFactor_1",
                    "SU_UserMassFlowPerDayOffset_1",
                    "SU_UserMassFlowPerHourFactor_1",
                    "SU_UserMassFlowPerHourOffset_1",
                    "SU_UserMassFlowPerMinuteFactor_1",
                    "SU_UserMassFlowPerMinuteOffset_1",
                    "SU_UserMassFlowPerSecondFactor_1",
                    "SU_UserMassFlowPerSecondOffset_1",
                    "SU_UserVolumeFlowPerDayFactor_1",
                    "SU_UserVolumeFlowPerDayOffset_1",
                    "SU_UserVolumeFlowPerHourFactor_1",
                    "SU_UserVolumeFlowPerHourOffset_1",
                    "SU_UserVolumeFlowPerMinuteFactor_1",
                    "SU_UserVolumeFlowPerMinuteOffset_1",
                    "SU_UserVolumeFlowPerSecondFactor_1",
                    "SU_UserVolumeFlowPerSecondOffset_1",
                    "SU_VolumeFlow_1"});
        // Shares affinity 3 with the pressure shock suppression parameter.
        attributes[9] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
        // The label text is "On value low flow cutoff", and the help on the next line asks for the
        // on value for the cut-off.
        attributes[10] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "OnValueLowFlowCutoff", "b9d8df08-e0fb-abb4-66ec-c0c0ced456a0", "On value low flow cutoff", "no description available");
        attributes[11] = new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "OnValueLowFlowCutoff_TT", "a4d40fe5-f5f0-a455-cee3-c7c2e1a7d9e7", "Enter on value for low flow cut off", "no description available");
        // The last slot, index 12, fills the thirteen-element array completely, so no entry is
        // left null.
        attributes[12] = new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2);
        return attributes;
    }
    }
}
