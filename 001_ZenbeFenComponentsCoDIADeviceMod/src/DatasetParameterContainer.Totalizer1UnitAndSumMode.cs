/*
 * Builds the decorator-attribute arrays for the first totalizer's parameters in this device model.
 * These cover failure mode, sum mode and its mapped copy, control, unit and its local copy, and
 * the Lo and LoLo limits. Each private static factory allocates an array sized exactly to the
 * entries it fills and returns a fresh array on every call, so no two callers share one. The
 * entries give each parameter its HART communication number, default, enumeration or float range,
 * validation rule, dependency class with the parameters it watches, refresh list, dataset
 * affinity, resource label and help, and allowed user levels. The methods never call each other;
 * they are tied together only by parameter names inside the attributes, as when TIC_TotUnit_1
 * appears in both limit dependencies.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA.Basic;
    using global::CoDIA.Basic.DataTypes;
    using global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules;
    using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
    using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
    using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
    using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
    
    
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        
        /// <summary>
        /// Attributes for TIC_FailsafeMode_1: a hidden enumerated parameter with HART number 489,
        /// validated against the TotalizerFailSafeMode_ENUM16 list and tied to the
        /// device-controller dataset.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_FailsafeMode_1_Attrs()
        {
            // The array length must match the highest index filled plus one: here indices 0 to 10
            // give 11. Adding an attribute without raising the size throws
            // IndexOutOfRangeException, and raising it without filling the slot leaves a null
            // entry.
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
            attrs[0] = new CommunicationConfigHARTAttribute(489);
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("TIC_FailsafeMode_1_1.html");
            // The default is a raw ushort, so it only has meaning as a member of the enumeration
            // set in the next entry, and EDDEnumValidationRule checks values against that list.
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(276)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(TotalizerFailSafeMode_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // The dependency class receives TIC_Channel_1 and STD_LockingState_1 by name. A
            // parameter renamed elsewhere must be renamed in this string too, because nothing
            // checks it at compile time.
            attrs[6] = new DependencyAttribute(typeof(TIC_FailsafeMode_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1");
            // The affinity target and the shared _String_UpDownloadDatasetParameter member of this
            // partial class are the same for every parameter here that carries an affinity.
            attrs[7] = new DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules.DatasetAffinityTarget.DeviceController, _String_UpDownloadDatasetParameter);
            // Label arguments are a resource set, a resource key, an identifier string, the
            // English text and a further descriptive text; changing the key or identifier alters
            // which resource entry is looked up.
            attrs[8] = new ConstantLabelAttribute(@"DeviceModelResources", @"FailureMode", "98e9d5fb-918b-350c-4566-456178778985", "Failure mode", "Previous: Fehlerbehandlung, Falls ein Fehler am Eingang vorliegt, wird der Summenzähler gemäß der Einstellung der Fehlerbe-handlung behandelt.");
            attrs[9] = new ConstantHelpAttribute(@"DeviceModelResources", @"FailureModeTotalizer_TT", "b5ca03ea-f4ee-5da0-b1e2-cddee3cfbe72", "Define totalizer behavior in alarm condition", "Previous: Fehlerbehandlung, Falls ein Fehler am Eingang vorliegt, wird der Summenzähler gemäß der Einstellung der Fehlerbe-handlung behandelt.");
            attrs[10] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser, global::CoDIA.Basic.DataTypes.UserLevel.ExpertUser);
            return attrs;
        }
        
        /// <summary>
        /// Attributes for TIC_MapSumMode_1, a visible counterpart of TIC_SumMode_1. It shares that
        /// parameter's enumeration, default of 33306 and refresh list, but uses its own HART
        /// number, 505.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_MapSumMode_1_Attrs()
        {
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
            // It is the only parameter in this group marked NotPersistentAttribute, and it carries
            // no DatasetAffinityAttribute.
            attrs[0] = new NotPersistentAttribute();
            attrs[1] = new CommunicationConfigHARTAttribute(505);
            attrs[2] = new ConstantHelpLinkAttribute(@"");
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(33306)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(TotalizerMode_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // Unlike TIC_SumMode_1, this dependency watches only STD_LockingState_1, not
            // TIC_Channel_1.
            attrs[6] = new DependencyAttribute(typeof(TIC_MapSumMode_1_GlobalDep), "STD_LockingState_1");
            // TIC_SumMode_1 declares the same two names, so a change to either sum-mode parameter
            // asks for both to be refreshed.
            attrs[7] = new RefreshParametersAttribute("TIC_MapSumMode_1", "TIC_SumMode_1");
            attrs[8] = new ConstantLabelAttribute(@"DeviceModelResources", @"OperatingModeTotalizerX_1", "7ff3ecf1-e0c6-a98b-c2ee-d7bef9aae6c4", "Operating mode totalizer 1", "Mapping of totalizer sum mode. Previously DEV_MapSumModeTIC1");
            attrs[9] = new ConstantHelpAttribute(@"DeviceModelResources", @"TotalizerOperatingMode_TT", "c0e206f2-c5e3-8dab-c3de-cfd5cfc4d75b", "Select totalizer calculation mode", "Mapping of totalizer sum mode. Previously DEV_MapSumModeTIC1");
            attrs[10] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser, global::CoDIA.Basic.DataTypes.UserLevel.ExpertUser);
            return attrs;
        }
        
        /// <summary>
        /// Attributes for the TIC_LoLoLimit_1 float limit. Apart from the HART number (496), label
        /// key and identifier strings, the entries match TIC_LoLimit_1_Attrs, so both methods
        /// should be edited together.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_LoLoLimit_1_Attrs()
        {
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
            attrs[0] = new CommunicationConfigHARTAttribute(496);
            attrs[1] = new ConstantHelpLinkAttribute(@"");
            // The default of -1.4E+21 lies inside the range set next, so it passes a range check
            // without clamping.
            attrs[2] = new DynamicFloatDefaultAttribute(-1.4E+21F);
            // The bounds of ±3.4E+38 sit just inside float.MaxValue of about 3.4028235E+38, so
            // this range admits almost any finite float.
            attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(-3.4E+38F, 3.4E+38F);
            attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.5f");
            // FloatMinMaxRule is applied with an extra argument of 1E-05, passed as a float.
            attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[6] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", "4d97999f-9433-11fd-322d-27240c0a03ef", "unit", "UNIT");
            // Besides STD_LockingState_1, the dependency watches all six SU_User factor and offset
            // parameters and TIC_TotUnit_1. The limit is therefore re-evaluated whenever the
            // totalizer unit or those user factors and offsets change.
            attrs[7] = new DependencyAttribute(typeof(TIC_LoLoLimit_1_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
            attrs[8] = new DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules.DatasetAffinityTarget.DeviceController, _String_UpDownloadDatasetParameter);
            attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", "LoLoAlarm", "527e9886-5e85-224a-328f-2b7250775d28", "Lo Lo alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Der Wert von LO_LO_LIM repräsentiert dabei die untere Alarmgrenze. Der digitale Ausgang des Summenzähler wird aktiv falls HI_HI_LIM überschritten oder LO_LO_LIM unter-schritten ist.");
            attrs[10] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser, global::CoDIA.Basic.DataTypes.UserLevel.ExpertUser);
            return attrs;
        }
        
        /// <summary>
        /// Attributes for TIC_TotUnit_1, the hidden totalizer-unit parameter with HART number 506.
        /// At 13 entries, this is the largest array in the group because it carries two dependency
        /// attributes.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_TotUnit_1_Attrs()
        {
            // Indices 0 to 12 are filled, so the size is 13.
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[13];
            attrs[0] = new CommunicationConfigHARTAttribute(506);
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("TIC_TotUnit_1_1.html");
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(1038)));
            // The enumerated list is dynamic here, unlike the constant lists used by the mode
            // parameters. TIC_TotUnit_1_Local uses the same dynamic list and the same default of
            // 1038.
            attrs[4] = new DynamicEDDEnumeratedListAttribute(typeof(TotalizerUnits_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            // The online dependency watches the channel, locking state and the three SU_User text
            // parameters alongside the unit.
            attrs[6] = new DependencyAttribute(typeof(TIC_TotUnit_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1", "SU_UserCorrVolumeText_1", "SU_UserMassText_1", "SU_UserVolumeText_1");
            // Values shown in the unit this parameter selects are listed here for refresh after a
            // change.
            attrs[7] = new RefreshParametersAttribute("TIC_LimitHysteresis_3", "TIC_Value_3", "DISP_Value03_100Percent_1", "TIC_HiLimit_3", "DISP_Value01_100Percent_1", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "DISP_Value01_0Percent_1", "TIC_HiHiLimit_3", "TIC_PresetQuantity_3", "HO_TvValue_1", "PFS_StateSwitchOffValue_1", "TIC_LoLoLimit_3", "TIC_LoLimit_3");
            // A second dependency uses the Offline placeholder and names TIC_TotUnit_1_Local
            // first, then the limits, values, preset quantities, display, HO and PFS values,
            // SU_User factors and offsets, and several selectors. Any new parameter expressed in
            // this unit must be added to this list to be covered offline.
            attrs[8] = new DependencyAttribute(typeof(TIC_TotUnit_1_OfflineUnitDep), global::CoDIA.Extension.Frameworks.DataObjects.Framework.Placeholder.Offline, "TIC_TotUnit_1_Local", "TIC_LimitHysteresis_1", "TIC_LimitHysteresis_2", "TIC_LimitHysteresis_3", "TIC_Value_1", "TIC_Value_2", "TIC_Value_3", "DISP_Value03_100Percent_1", "TIC_HiLimit_1", "TIC_HiLimit_2", "TIC_HiLimit_3", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "DISP_Value01_0Percent_1", "TIC_HiHiLimit_1", "TIC_HiHiLimit_2", "TIC_HiHiLimit_3", "HO_TvValue_1", "DISP_Value01_100Percent_1", "TIC_PresetQuantity_1", "TIC_PresetQuantity_2", "TIC_PresetQuantity_3", "HO_SvValue_1", "DISP_Value03_0Percent_1", "TIC_LoLoLimit_1", "TIC_LoLoLimit_2", "TIC_LoLoLimit_3", "PFS_StateSwitchOffValue_1", "TIC_LoLimit_1", "TIC_LoLimit_2", "TIC_LoLimit_3", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "DISP_InputSelector03_1", "HO_QVSelector_1", "PFS_LimitCheckSelector_1", "DISP_InputSelector01_1", "HO_TVSelector_1", "HO_SVSelector_1");
            attrs[9] = new DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules.DatasetAffinityTarget.DeviceController, _String_UpDownloadDatasetParameter);
            attrs[10] = new ConstantLabelAttribute(@"DeviceModelResources", @"UnitTotalizer", "cb745586-8294-3f4f-3a8f-666783548c8d", "Unit totalizer", "Summenzählereinheit");
            attrs[11] = new ConstantHelpAttribute(@"DeviceModelResources", @"TotalizerUnit_TT", "9f9ee186-8f8f-2c41-6b8f-727d4d7276a7", "Select process variable totalizer unit", "Summenzählereinheit");
            attrs[12] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser, global::CoDIA.Basic.DataTypes.UserLevel.ExpertUser);
            return attrs;
        }
        
        /// <summary>
        /// Attributes for TIC_TotUnit_1_Local, used as a companion of TIC_TotUnit_1 in that
        /// parameter's offline dependency. It has only four entries: no HART number, visibility
        /// flag, dependency, affinity, label or user level.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_TotUnit_1_Local_Attrs()
        {
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[4];
            attrs[0] = new ConstantHelpLinkAttribute("");
            // The default and enumeration match TIC_TotUnit_1_Attrs, so the two stay comparable
            // value for value; changing one without the other breaks that match.
            attrs[1] = new ConstantU16DefaultAttribute(((ushort)(1038)));
            attrs[2] = new DynamicEDDEnumeratedListAttribute(typeof(TotalizerUnits_ENUM16));
            attrs[3] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            return attrs;
        }
        
        /// <summary>
        /// Attributes for TIC_SumMode_1, the hidden sum-mode parameter with HART number 492 and
        /// default 33306, validated against TotalizerMode_ENUM16.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_SumMode_1_Attrs()
        {
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[12];
            attrs[0] = new CommunicationConfigHARTAttribute(492);
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("TIC_SumMode_1_1.html");
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(33306)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(TotalizerMode_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new DependencyAttribute(typeof(TIC_SumMode_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1");
            // This is the same refresh pair as TIC_MapSumMode_1, including this parameter itself.
            attrs[7] = new RefreshParametersAttribute("TIC_MapSumMode_1", "TIC_SumMode_1");
            attrs[8] = new DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules.DatasetAffinityTarget.DeviceController, _String_UpDownloadDatasetParameter);
            attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"TotalizerOperationMode", "bcd5c9ef-f004-97ab-b6ee-6b7182328388", "Totalizer operation mode", "Previous: SummenZaehlerModus Die Auswahl der zu nutzenden Signalwerte für die eigentliche Summierungsfunktion wird über den Parameter Summenzählermodus definiert.");
            attrs[10] = new ConstantHelpAttribute(@"DeviceModelResources", @"TotalizerOperatingMode_TT", "a1bef6f4-f6dc-9ba5-d0ed-ccca3f756d96", "Select totalizer calculation mode", "Previous: SummenZaehlerModus Die Auswahl der zu nutzenden Signalwerte für die eigentliche Summierungsfunktion wird über den Parameter Summenzählermodus definiert.");
            attrs[11] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser, global::CoDIA.Basic.DataTypes.UserLevel.ExpertUser);
            return attrs;
        }
        
        /// <summary>
        /// Attributes for TIC_Control_1, the totalizer control parameter with HART number 499 and
        /// default 33310, validated against TotalizerControlMode_ENUM16.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_Control_1_Attrs()
        {
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[12];
            attrs[0] = new CommunicationConfigHARTAttribute(499);
            attrs[1] = new NotVisibleAttribute();
            attrs[2] = new ConstantHelpLinkAttribute("TIC_Control_1_1.html");
            attrs[3] = new ConstantU16DefaultAttribute(((ushort)(33310)));
            attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(TotalizerControlMode_ENUM16));
            attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
            attrs[6] = new DependencyAttribute(typeof(TIC_Control_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1");
            // A change to the control parameter asks for TIC_Value_1 to be refreshed as well as
            // the control parameter itself.
            attrs[7] = new RefreshParametersAttribute("TIC_Control_1", "TIC_Value_1");
            attrs[8] = new DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules.DatasetAffinityTarget.DeviceController, _String_UpDownloadDatasetParameter);
            attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"ControlTotalizerX_1", "baeebaf8-c8f4-754f-588f-4d5a807e779a", "Control Totalizer 1", "Previous: SummenzaehlerSteuerung Die Summierfunktion lässt sich durch den Parameter Summenzähler_Steuerung steuern. Es besteht die Mög-lichkeit den Summenzähler zurückzusetzen, mit einem vordefinierten Wert zu initialisieren oder die eigentli-che Summierfunktion durchzuführen.");
            attrs[10] = new ConstantHelpAttribute(@"DeviceModelResources", @"ControlTotalizer_TT", "baaf00d4-e3dd-3f47-7170-61748b697f94", "Control totalizer value", "Previous: SummenzaehlerSteuerung Die Summierfunktion lässt sich durch den Parameter Summenzähler_Steuerung steuern. Es besteht die Mög-lichkeit den Summenzähler zurückzusetzen, mit einem vordefinierten Wert zu initialisieren oder die eigentli-che Summierfunktion durchzuführen.");
            // This is the only parameter in this group whose user-level list names BasicUser
            // alone; the others also name ExpertUser.
            attrs[11] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser);
            return attrs;
        }
        
        /// <summary>
        /// Attributes for TIC_LoLimit_1 with HART number 495. Default, range, display format,
        /// constraint and dependency list are identical to TIC_LoLoLimit_1_Attrs.
        /// </summary>
        private static global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] TIC_LoLimit_1_Attrs()
        {
            global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[] attrs = new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectDecoratorAttributeBase[11];
            attrs[0] = new CommunicationConfigHARTAttribute(495);
            attrs[1] = new ConstantHelpLinkAttribute(@"");
            attrs[2] = new DynamicFloatDefaultAttribute(-1.4E+21F);
            attrs[3] = new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(-3.4E+38F, 3.4E+38F);
            attrs[4] = new ConstantEDDEditDisplayFormatAttribute("6.5f");
            // The constraint is the same FloatMinMaxRule with 1E-05 used for the LoLo limit.
            attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05F);
            attrs[6] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", "5c8b9f56-4033-11fd-2c4e-070b02c60334", "unit", "UNIT");
            // This is the same eight watched names as the LoLo limit, so a unit switch through
            // TIC_TotUnit_1 reaches both limits.
            attrs[7] = new DependencyAttribute(typeof(TIC_LoLimit_1_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
            attrs[8] = new DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.DataObjects.ApplicationModules.DatasetAffinityTarget.DeviceController, _String_UpDownloadDatasetParameter);
            attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", "LoAlarm", "59745586-7995-1747-4792-5706eefe1128", "Lo alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Die Grenzwerte der Warnmeldung stellen die Parameter HI_LIM bzw. LO_LIM dar.");
            attrs[10] = new UserLevelAttribute(global::CoDIA.Basic.DataTypes.UserLevel.BasicUser, global::CoDIA.Basic.DataTypes.UserLevel.ExpertUser);
            return attrs;
        }
    }
}
