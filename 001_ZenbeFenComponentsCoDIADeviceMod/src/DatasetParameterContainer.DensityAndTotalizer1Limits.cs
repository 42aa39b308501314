/*
 * Declares the decorator attributes for ten device parameters covering the density unit and
 * totalizer 1, plus the data-object fields for parameters that those attributes refer to by name.
 * Each private static *_Attrs method allocates an array sized to exactly the number of slots it
 * fills, assigns them from index 0 upward, and returns a new array on every call. The attributes
 * carry HART communication numbers, defaults, ranges, display formats, validation rules, labels,
 * help texts and user levels. DependencyAttribute and RefreshParametersAttribute link one
 * parameter to others through string names, and these names spell the public fields declared at
 * the bottom.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  public partial class DatasetParameterContainer : DataObjectContainerBase
  {
    #region Attribute definition

    /// <summary>
    /// Attributes for the density unit selector. Twelve slots are filled, 0 through 11; any slot
    /// left unassigned would stay null in the returned array, so the size and the highest index
    /// must change together. The enumerated default is checked by EDDEnumValidationRule against the
    /// values of Density_ENUM16.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SU_Density_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[12];

      attrs[0] = new CommunicationConfigHARTAttribute(432);
      attrs[1] = new ConstantHelpLinkAttribute(@"SU_Density_1_1.html");
      attrs[2] = new ConstantU16DefaultAttribute(1103);
      attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(Density_ENUM16));
      attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
      // The array carries two DependencyAttributes. This global one names only the locking state.
      // The offline-unit one at slot 7 lists SU_Density_1_Local and
      // HI_DestinationDeviceVariable_1, which the refresh list at slot 6 does not name.
      attrs[5] = new DependencyAttribute(typeof(SU_Density_1_GlobalDep), "STD_LockingState_1");
      attrs[6] = new RefreshParametersAttribute("FLOW_ReferenceDensity_1", "MID_FixedDensity_1", "HI_DeviceVariableInput_1", "MID_InputDensity_1");
      attrs[7] = new DependencyAttribute(typeof(SU_Density_1_OfflineUnitDep), "SU_Density_1_Local", "FLOW_ReferenceDensity_1", "MID_FixedDensity_1", "MID_InputDensity_1", "HI_DeviceVariableInput_1", "HI_DestinationDeviceVariable_1");
      attrs[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"DensityUnit", @"4446836b-9294-4850-767e-58737f731838", @"Density unit", @"no description available");
      attrs[10] = new ConstantHelpAttribute(@"DeviceModelResources", @"DensityUnit_TT", @"12787297-8e8d-4065-607b-7a7380697172", @"Select density unit", @"no description available");
      attrs[11] = new UserLevelAttribute(1,2);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the local copy of the density unit. There are four slots and no HART number,
    /// label, dependency or user level. The enumerated list is the dynamic variant rather than the
    /// constant one. The default matches SU_Density_1's, and this parameter's name is the first
    /// entry in SU_Density_1's offline-unit dependency.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SU_Density_1_Local_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[4];

      attrs[0] = new ConstantHelpLinkAttribute(@"");
      attrs[1] = new ConstantU16DefaultAttribute(1103);
      attrs[2] = new DynamicEDDEnumeratedListAttribute(typeof(Density_ENUM16));
      attrs[3] = new ConstraintAttribute(typeof(EDDEnumValidationRule));

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the totalizer limit hysteresis. Its dependency list names the same eight
    /// parameters, in the same order, as the Hi and HiHi limits.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_LimitHysteresis_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];

      attrs[0] = new CommunicationConfigHARTAttribute(494);
      attrs[1] = new ConstantHelpLinkAttribute(@"");
      attrs[2] = new DynamicFloatDefaultAttribute(0.0f);
      // The bounds are ±3.0E+38, narrower than the ±3.4E+38 used by the other float entries here.
      // Both values fit in a float, whose maximum is about 3.4028E+38.
      attrs[3] = new DynamicRangeAttribute(-3.0E+38f, 3.0E+38f);
      // "6.4f" shows one fewer decimal place than the "6.5f" used by the other totalizer floats.
      attrs[4] = new ConstantEDDEditDisplayFormatAttribute(@"6.4f");
      attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1.0E-5f);
      attrs[6] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", @"73b594a9-7f44-4a74-7a9e-5a30362a2951", @"unit", @"UNIT");
      attrs[7] = new DependencyAttribute(typeof(TIC_LimitHysteresis_1_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
      attrs[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"LimitHysteresis", @"d2d01200-14f0-bba9-cce8-8e5f5c688570", @"Limit hysteresis", @"Previous: LimitHysterese. Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Bei der Über- bzw. Unterschreitung der Grenzen wird ein Hysterese-Wert berücksichtigt.Die Hysterese deckt dabei den Bereich unterhalb von HI_LIM bzw. HI_HI_LIM und den Bereich oberhalb von LO_LIM bzw. LO_LO_LIM ab.");
      attrs[10] = new UserLevelAttribute(1,2);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for totalizer value 1. Like TIC_OverflowValue_1, its HART attribute takes a
    /// second argument of true, it is marked NotVisible, and it has no DatasetAffinityAttribute.
    /// Its dependency list puts TIC_Channel_1 in front of the eight names used by the limit
    /// entries. Its user level is (1,3) rather than (1,2).
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_Value_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];

      attrs[0] = new CommunicationConfigHARTAttribute(502, true);
      attrs[1] = new NotVisibleAttribute();
      attrs[2] = new ConstantHelpLinkAttribute(@"TIC_Value_1_1.html");
      attrs[3] = new DynamicFloatDefaultAttribute(0.0f);
      attrs[4] = new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f);
      attrs[5] = new ConstantEDDEditDisplayFormatAttribute(@"6.5f");
      attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1.0E-5f);
      attrs[7] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", @"62424b56-403d-031e-1826-fcc7020b1228", @"unit", @"UNIT");
      attrs[8] = new DependencyAttribute(typeof(TIC_Value_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
      attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"TotalizerValueX_1", @"6ed3a996-a187-4244-6085-664e70777e83", @"Totalizer value 1", @"Previous: SummenZaehlerWert, Aufsummierter Wert");
      attrs[10] = new UserLevelAttribute(1,3);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the Hi limit of totalizer 1.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_HiLimit_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];

      attrs[0] = new CommunicationConfigHARTAttribute(491);
      attrs[1] = new ConstantHelpLinkAttribute(@"");
      // The 22-digit literal equals 1.4E+21, which lies well inside the ±3.4E+38 range set in the
      // next slot.
      attrs[2] = new DynamicFloatDefaultAttribute(1400000000000000000000.0f);
      attrs[3] = new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f);
      attrs[4] = new ConstantEDDEditDisplayFormatAttribute(@"6.5f");
      attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1.0E-5f);
      attrs[6] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", @"5c8b9f56-402f-0bfd-2c4e-070b02c60334", @"unit", @"UNIT");
      attrs[7] = new DependencyAttribute(typeof(TIC_HiLimit_1_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
      attrs[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"HiAlarm", @"59745586-758f-1747-4792-5300eefe1128", @"Hi alarm", @"Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Die Grenzwerte der Warnmeldung stellen die Parameter HI_LIM bzw. LO_LIM dar.");
      attrs[10] = new UserLevelAttribute(1,2);

      return attrs;
    }

      
    /// <summary>
    /// Mirrors TIC_HiLimit_1_Attrs slot for slot, including the 1.4E+21 default. Only the HART
    /// number, the dependency class, the unit GUID and the label resource differ.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_HiHiLimit_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];

      attrs[0] = new CommunicationConfigHARTAttribute(490);
      attrs[1] = new ConstantHelpLinkAttribute(@"");
      attrs[2] = new DynamicFloatDefaultAttribute(1400000000000000000000.0f);
      attrs[3] = new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f);
      attrs[4] = new ConstantEDDEditDisplayFormatAttribute(@"6.5f");
      attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1.0E-5f);
      attrs[6] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", @"4d97999f-942f-0bf9-2c2d-27240c0a03ef", @"unit", @"UNIT");
      attrs[7] = new DependencyAttribute(typeof(TIC_HiHiLimit_1_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
      attrs[8] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[9] = new ConstantLabelAttribute(@"DeviceModelResources", @"HiHiAlarm", @"527e9886-5e85-1e44-2e89-276c4c715d28", @"Hi Hi alarm", @"Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Der Wert von HI_HI_LIM repräsentiert dabei die obere Alarmgrenze. Der digitale Ausgang des Summenzähler wird aktiv falls HI_HI_LIM überschritten oder LO_LO_LIM unter-schritten ist.");
      attrs[10] = new UserLevelAttribute(1,2);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the process variable that feeds totalizer 1, chosen from
    /// TICInputSelector_ENUM16.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_Channel_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[11];

      attrs[0] = new CommunicationConfigHARTAttribute(503);
      attrs[1] = new ConstantHelpLinkAttribute(@"TIC_Channel_1_1.html");
      attrs[2] = new ConstantU16DefaultAttribute(33122);
      attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(TICInputSelector_ENUM16));
      attrs[4] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
      attrs[5] = new DependencyAttribute(typeof(TIC_Channel_1_GlobalDep), "STD_LockingState_1");
      // TIC_TotUnit_1 is the only refresh target. That name closes the dependency lists of the
      // value, hysteresis, limit and preset entries, and TIC_Channel_1 itself opens the dependency
      // lists of the value, overflow and preset entries.
      attrs[6] = new RefreshParametersAttribute("TIC_TotUnit_1");
      attrs[7] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[8] = new ConstantLabelAttribute(@"DeviceModelResources", @"AssignProcessVariable", @"c4cab6f8-d7fa-abb0-b28e-317173677797", @"Assign process variable", @"no description available");
      attrs[9] = new ConstantHelpAttribute(@"DeviceModelResources", @"AssignProcessVariableTotalizer_TT", @"090b5431-f4f0-a0a1-c4c3-ecc8e0d2f604", @"Select process variable for totalizer", @"no description available");
      attrs[10] = new UserLevelAttribute(1,2);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the totalizer overflow counter. There are nine slots and no default, unit or
    /// dataset-affinity attribute.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_OverflowValue_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[9];

      attrs[0] = new CommunicationConfigHARTAttribute(497, true);
      attrs[1] = new NotVisibleAttribute();
      attrs[2] = new ConstantHelpLinkAttribute(@"TIC_OverflowValue_1_1.html");
      // Unlike the other floats here, this range is constant rather than dynamic, at ±32000.
      attrs[3] = new ConstantRangeAttribute(-32000.0f, 32000.0f);
      // "6.0f" formats the value with no decimal places.
      attrs[4] = new ConstantEDDEditDisplayFormatAttribute(@"6.0f");
      attrs[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1.0E-5f);
      attrs[6] = new DependencyAttribute(typeof(TIC_OverflowValue_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1");
      attrs[7] = new ConstantLabelAttribute(@"DeviceModelResources", @"TotalizerOverflowX_1", @"cef1ecd7-1001-ada0-83ee-b8d4db9a7694", @"Totalizer overflow 1", @"Previous: SummenZaehlerUeberlauf, Wird der Float-Wertebereich des Zählerwertes überschritten wird der Wert des Parameters Summenzählerüberlauf inkrementiert. Bei negativen Überläufen des Wertebereichs wird der Summenzählerüberlauf dekrementiert.");
      attrs[8] = new UserLevelAttribute(1,3);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the totalizer preset value. At thirteen slots this is the longest list in
    /// this file. Although marked NotVisible, it still has a dataset affinity and a help tooltip.
    /// UserLevelAttribute is given the single argument 1.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_PresetQuantity_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[13];

      attrs[0] = new CommunicationConfigHARTAttribute(498);
      attrs[1] = new NotVisibleAttribute();
      attrs[2] = new ConstantHelpLinkAttribute(@"TIC_PresetQuantity_1_1.html");
      attrs[3] = new DynamicFloatDefaultAttribute(0.0f);
      attrs[4] = new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f);
      attrs[5] = new ConstantEDDEditDisplayFormatAttribute(@"6.5f");
      attrs[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1.0E-5f);
      attrs[7] = new DynamicUnitAttribute(@"DeviceModelResources", @"_unit", @"7796a495-5176-6965-7f9a-320838173253", @"unit", @"UNIT");
      attrs[8] = new DependencyAttribute(typeof(TIC_PresetQuantity_1_GlobalDep), "TIC_Channel_1", "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_1");
      attrs[9] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[10] = new ConstantLabelAttribute(@"DeviceModelResources", @"PresetValueX_1", @"aae0e602-17f4-a2b3-7651-4d597a6e7c98", @"Preset value 1", @"Previous: Vorwahlmenge, Die Vorwahlmenge dient zur Vorbelegung des Summenzählerwertes.");
      attrs[11] = new ConstantHelpAttribute(@"DeviceModelResources", @"PresetValue_TT", @"acdb091c-eeee-9888-3370-606e7b6e7d84", @"Specify start value for totalizer", @"Previous: Vorwahlmenge, Die Vorwahlmenge dient zur Vorbelegung des Summenzählerwertes.");
      attrs[12] = new UserLevelAttribute(1);

      return attrs;
    }

      
    /// <summary>
    /// Attributes for the internal totalizer control mode, validated against
    /// TotalizerControlMode_ENUM16.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_InternalControl_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[10];

      // NotPrintableAttribute occupies slot 0, so every other attribute in this array sits one
      // index later than in the other enum entries.
      attrs[0] = new NotPrintableAttribute();
      attrs[1] = new CommunicationConfigHARTAttribute(501);
      attrs[2] = new ConstantHelpLinkAttribute(@"");
      attrs[3] = new ConstantU16DefaultAttribute(33310);
      attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(TotalizerControlMode_ENUM16));
      attrs[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule));
      attrs[6] = new DependencyAttribute(typeof(TIC_InternalControl_1_GlobalDep), "STD_LockingState_1");
      attrs[7] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
      attrs[8] = new ConstantLabelAttribute(@"DeviceModelResources", @"InternalTotalizerControl", @"2d62386f-ef0a-bcab-bee8-92c9d2acf901", @"Internal totalizer control", @"Interner Mapping Parameter von  Control . Wird benötigt zum persistenten Speichern von ausgewählten Enum-Elementen. ");
      // The only UserLevelAttribute in this file with a single value other than 1.
      attrs[9] = new UserLevelAttribute(5);

      return attrs;
    }

    #endregion

    #region Property Definition

    /// <summary>
    /// These public fields have no initializer here, so each holds null until it is assigned. The
    /// strings in the dependency and refresh lists above spell these names exactly, so renaming a
    /// field must be matched in those strings.
    /// </summary>
    public EDDFloatDataObject FLOW_ReferenceDensity_1;

    /// <summary>
    /// Named only in SU_Density_1's offline-unit dependency, not in its refresh list.
    /// </summary>
    public EDDEnumerated16DataObject HI_DestinationDeviceVariable_1;

    public EDDFloatDataObject HI_DeviceVariableInput_1;

    public EDDFloatDataObject MID_FixedDensity_1;

    public EDDFloatDataObject MID_InputDensity_1;

    /// <summary>
    /// Bit-enumerated. It is named in the global dependency of nine of the ten attribute methods,
    /// every one except SU_Density_1_Local_Attrs.
    /// </summary>
    public EDDBitEnumerated16DataObject STD_LockingState_1;

    /// <summary>
    /// This field and the five user factor and offset fields below appear together, always in the
    /// same order, in the dependency lists of the hysteresis, value, Hi limit, HiHi limit and
    /// preset entries.
    /// </summary>
    public EDDFloatDataObject SU_UserMassOffset_1;

    public EDDFloatDataObject SU_UserCorrVolumeOffset_1;

    public EDDFloatDataObject SU_UserMassFactor_1;

    public EDDFloatDataObject SU_UserVolumeOffset_1;

    public EDDFloatDataObject SU_UserCorrVolumeFactor_1;

    public EDDFloatDataObject SU_UserVolumeFactor_1;

    /// <summary>
    /// Backs the attribute set built by SU_Density_1_Local_Attrs and is named in SU_Density_1's
    /// offline-unit dependency.
    /// </summary>
    public EDDEnumerated16DataObject SU_Density_1_Local;

    /// <summary>
    /// Enumerated selector named in the dependency lists of the value, overflow and preset entries.
    /// </summary>
    public EDDEnumerated16DataObject TIC_Channel_1;

    /// <summary>
    /// The last name in five totalizer dependency lists and the sole refresh target of
    /// TIC_Channel_1.
    /// </summary>
    public EDDEnumerated16DataObject TIC_TotUnit_1;

    #endregion
  }
}
