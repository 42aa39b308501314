/*
 * Holds the parameter definitions for the third totalizer in the partial
 * DatasetParameterContainer, covering the shared locking-state and user factor/offset fields plus
 * static factories that return a decorator array for each totalizer parameter. Each factory builds
 * a new array on every call, bundling a HART communication setting, default, range or enum list,
 * validation rule, unit, label and user levels. The DependencyAttribute entries connect the
 * parameters: value, preset and both limits name the six user factor/offset floats and
 * TIC_TotUnit_3 as inputs, and every factory names STD_LockingState_1. RefreshParametersAttribute
 * adds a second chain: a channel change names TIC_TotUnit_3 for refresh, and that unit feeds the
 * unit-bearing parameters.
 */
using System;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  public partial class DatasetParameterContainer : DataObjectContainerBase
  {
    /// <summary>
    /// A 16-bit bit-enumerated field that appears in the DependencyAttribute list of every factory
    /// below, so all nine totalizer parameters take it as an input to their dependency rule.
    /// </summary>
    public EDDBitEnumerated16DataObject STD_LockingState_1;

    /// <summary>
    /// This float and the five after it are always listed together in the dependencies of
    /// TIC_Value_3, TIC_PresetQuantity_3, TIC_HiLimit_3 and TIC_HiHiLimit_3, the four parameters
    /// that also carry a DynamicUnitAttribute.
    /// </summary>
    public EDDFloatDataObject SU_UserMassOffset_1;

    public EDDFloatDataObject SU_UserCorrVolumeOffset_1;

    public EDDFloatDataObject SU_UserMassFactor_1;

    public EDDFloatDataObject SU_UserVolumeOffset_1;

    public EDDFloatDataObject SU_UserCorrVolumeFactor_1;

    public EDDFloatDataObject SU_UserVolumeFactor_1;

    /// <summary>
    /// Listed as a dependency of the value, overflow, preset and failsafe parameters but not of the
    /// two limits; its own attributes name TIC_TotUnit_3 for refresh.
    /// </summary>
    public EDDEnumerated16DataObject TIC_Channel_3;

    /// <summary>
    /// Non-persistent enum whose attributes name both itself and TIC_SumMode_3 for refresh.
    /// </summary>
    public EDDEnumerated16DataObject TIC_MapSumMode_3;

    /// <summary>
    /// The last dependency name of the value, preset and limit parameters, and the target of the
    /// refresh named by TIC_Channel_3.
    /// </summary>
    public EDDEnumerated16DataObject TIC_TotUnit_3;

    /// <summary>
    /// Named for refresh by TIC_MapSumMode_3; it has no attribute factory in this part of the
    /// class.
    /// </summary>
    public EDDEnumerated16DataObject TIC_SumMode_3;

    /// <summary>
    /// Unlike the two limits and the preset, this hidden parameter has no DatasetAffinityAttribute,
    /// and its user levels end with OPERATOR rather than AUTHOR.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_Value_3_Attrs()
    {
      // The nine-name dependency list is the two-name list (channel and locking state) plus the
      // seven factor/offset/unit names, so any of them changing feeds TIC_Value_3_GlobalDep.
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(502, 2, true),
        new NotVisibleAttribute(),
        new ConstantHelpLinkAttribute("TIC_Value_3_1.html"),
        new DynamicFloatDefaultAttribute(0f),
        new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f),
        new ConstantEDDEditDisplayFormatAttribute("6.5f"),
        new ConstraintAttribute(typeof (FloatMinMaxRule), 1E-05f),
        new DynamicUnitAttribute("DeviceModelResources", "_unit", "62424b56-403d-031e-1826-fcc9020b1228", "unit", "UNIT"),
        new DependencyAttribute(typeof (TIC_Value_3_GlobalDep), "TIC_Channel_3", "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1",
                                "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"),
        new ConstantLabelAttribute("DeviceModelResources", "TotalizerValueX_3", "70d3ab96-a187-4244-6085-664e70777e83", "Totalizer value 3", "Previous: SummenZaehlerWert, Aufsummierter Wert"),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.OPERATOR)
      };
    }

    /// <summary>
    /// Same shape as the HiHi factory below; the two differ only in HART number (491 here, 490
    /// there), unit and label resource keys, and dependency rule type.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_HiLimit_3_Attrs()
    {
      // The dependency list omits TIC_Channel_3, so the limit's rule is fed by locking state, the
      // six user factors/offsets and the unit, but not by the channel selection.
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(491, 2),
        new ConstantHelpLinkAttribute(""),
        new DynamicFloatDefaultAttribute(1.4E+21f),
        new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f),
        new ConstantEDDEditDisplayFormatAttribute("6.5f"),
        new ConstraintAttribute(typeof (FloatMinMaxRule), 1E-05f),
        new DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-402f-0bfd-2c4e-070b02c80334", "unit", "UNIT"),
        new DependencyAttribute(typeof (TIC_HiLimit_3_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1",
                                "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"),
        new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
        new ConstantLabelAttribute("DeviceModelResources", "HiAlarm", "59745786-758f-1747-4792-5300eefe1128", "Hi alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Die Grenzwerte der Warnmeldung stellen die Parameter HI_LIM bzw. LO_LIM dar."),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.AUTHOR)
      };
    }

    /// <summary>
    /// Defaults to the same 1.4E+21f as TIC_HiLimit_3 and has the same full float range, so nothing
    /// in these attributes forces the two limits into any ordering.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_HiHiLimit_3_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(490, 2),
        new ConstantHelpLinkAttribute(""),
        new DynamicFloatDefaultAttribute(1.4E+21f),
        new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f),
        new ConstantEDDEditDisplayFormatAttribute("6.5f"),
        new ConstraintAttribute(typeof (FloatMinMaxRule), 1E-05f),
        new DynamicUnitAttribute("DeviceModelResources", "_unit", "4d97999f-942f-0bf9-2c2d-27240c0a03f1", "unit", "UNIT"),
        new DependencyAttribute(typeof (TIC_HiHiLimit_3_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1",
                                "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"),
        new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
        new ConstantLabelAttribute("DeviceModelResources", "HiHiAlarm", "527e9886-6085-1e44-2e89-276c4c715d28", "Hi Hi alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Der Wert von HI_HI_LIM repräsentiert dabei die obere Alarmgrenze. Der digitale Ausgang des Summenzähler wird aktiv falls HI_HI_LIM überschritten oder LO_LO_LIM unter-schritten ist."),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.AUTHOR)
      };
    }

    /// <summary>
    /// Depends only on the locking state; its RefreshParametersAttribute names TIC_TotUnit_3, which
    /// in turn is a dependency of the value, preset and both limits.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_Channel_3_Attrs()
    {
      // The U16 default has to be a member of TICInputSelector_ENUM16 for EDDEnumValidationRule to
      // accept it, so changing either one means checking the other.
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(503, 2),
        new ConstantHelpLinkAttribute("TIC_Channel_3_1.html"),
        new ConstantU16DefaultAttribute(33122),
        new ConstantEDDEnumeratedListAttribute(typeof (TICInputSelector_ENUM16)),
        new ConstraintAttribute(typeof (EDDEnumValidationRule)),
        new DependencyAttribute(typeof (TIC_Channel_3_GlobalDep), "STD_LockingState_1"),
        new RefreshParametersAttribute("TIC_TotUnit_3"),
        new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
        new ConstantLabelAttribute("DeviceModelResources", "AssignProcessVariable", "c4cab8f8-d7fa-abb0-b28e-317173677797", "Assign process variable", "no description available"),
        new ConstantHelpAttribute("DeviceModelResources", "AssignProcessVariableTotalizer_TT", "090d5431-f4f0-a0a1-c4c3-ecc8e0d2f604", "Select process variable for totalizer", "no description available"),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.AUTHOR)
      };
    }

    /// <summary>
    /// Unlike the other float parameters here, this one uses a constant range of -32000 to 32000, a
    /// "6.0f" display format and no default or unit attribute.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_OverflowValue_3_Attrs()
    {
      // Shares the third HART argument true with TIC_Value_3; the remaining arguments are a HART
      // number and a 2.
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(497, 2, true),
        new NotVisibleAttribute(),
        new ConstantHelpLinkAttribute("TIC_OverflowValue_3_1.html"),
        new ConstantRangeAttribute(-32000f, 32000f),
        new ConstantEDDEditDisplayFormatAttribute("6.0f"),
        new ConstraintAttribute(typeof (FloatMinMaxRule), 1E-05f),
        new DependencyAttribute(typeof (TIC_OverflowValue_3_GlobalDep), "TIC_Channel_3", "STD_LockingState_1"),
        new ConstantLabelAttribute("DeviceModelResources", "TotalizerOverflowX_3", "cef1ecd7-1001-ada0-85ee-b8d4db9c7694", "Totalizer overflow 3", "Previous: SummenZaehlerUeberlauf, Wird der Float-Wertebereich des Zählerwertes überschritten wird der Wert des Parameters Summenzählerüberlauf inkrementiert. Bei negativen Überläufen des Wertebereichs wird der Summenzählerüberlauf dekrementiert."),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.OPERATOR)
      };
    }

    /// <summary>
    /// Restricted to the DEVELOPMENT user level alone, while the value, limits and other enums here
    /// also grant OPERATOR or AUTHOR.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_PresetQuantity_3_Attrs()
    {
      // Carries both a label and a help resource, and has the same nine-name dependency list as
      // TIC_Value_3.
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(498, 2),
        new NotVisibleAttribute(),
        new ConstantHelpLinkAttribute("TIC_PresetQuantity_3_1.html"),
        new DynamicFloatDefaultAttribute(0f),
        new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f),
        new ConstantEDDEditDisplayFormatAttribute("6.5f"),
        new ConstraintAttribute(typeof (FloatMinMaxRule), 1E-05f),
        new DynamicUnitAttribute("DeviceModelResources", "_unit", "7796a495-5376-6965-7f9a-320838173253", "unit", "UNIT"),
        new DependencyAttribute(typeof (TIC_PresetQuantity_3_GlobalDep), "TIC_Channel_3", "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1",
                                "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"),
        new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
        new ConstantLabelAttribute("DeviceModelResources", "PresetValueX_3", "aae0e602-17f4-a2b3-7853-4d597a6e7c98", "Preset value 3", "Previous: Vorwahlmenge, Die Vorwahlmenge dient zur Vorbelegung des Summenzählerwertes."),
        new ConstantHelpAttribute("DeviceModelResources", "PresetValue_TT", "acdb091c-eeee-9888-3570-606e7b6e7d84", "Specify start value for totalizer", "Previous: Vorwahlmenge, Die Vorwahlmenge dient zur Vorbelegung des Summenzählerwertes."),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT)
      };
    }

    /// <summary>
    /// The only factory here that starts with NotPrintableAttribute and grants only the USERROLE
    /// level; it has no NotVisibleAttribute.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_InternalControl_3_Attrs()
    {
      // Its default is checked by EDDEnumValidationRule against TotalizerControlMode_ENUM16, and
      // its only dependency is the locking state.
      return new DataObjectDecoratorAttributeBase[]
      {
        new NotPrintableAttribute(),
        new CommunicationConfigHARTAttribute(501, 2),
        new ConstantHelpLinkAttribute(""),
        new ConstantU16DefaultAttribute(33310),
        new ConstantEDDEnumeratedListAttribute(typeof (TotalizerControlMode_ENUM16)),
        new ConstraintAttribute(typeof (EDDEnumValidationRule)),
        new DependencyAttribute(typeof (TIC_InternalControl_3_GlobalDep), "STD_LockingState_1"),
        new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
        new ConstantLabelAttribute("DeviceModelResources", "InternalTotalizerControl", "2d62386f-ef0a-bcab-bee8-94c9d2acf901", "Internal totalizer control", "Interner Mapping Parameter von  Control . Wird benötigt zum persistenten Speichern von ausgewählten Enum-Elementen. "),
        new UserLevelAttribute(UserLevelEnum.USERROLE)
      };
    }

    /// <summary>
    /// Hidden like the value and overflow parameters, yet it keeps a DatasetAffinityAttribute with
    /// dataset 3.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_FailsafeMode_3_Attrs()
    {
      // Depends on TIC_Channel_3 and the locking state, the same pair as the overflow parameter.
      return new DataObjectDecoratorAttributeBase[]
      {
        new CommunicationConfigHARTAttribute(489, 2),
        new NotVisibleAttribute(),
        new ConstantHelpLinkAttribute("TIC_FailsafeMode_3_1.html"),
        new ConstantU16DefaultAttribute(276),
        new ConstantEDDEnumeratedListAttribute(typeof (TotalizerFailSafeMode_ENUM16)),
        new ConstraintAttribute(typeof (EDDEnumValidationRule)),
        new DependencyAttribute(typeof (TIC_FailsafeMode_3_GlobalDep), "TIC_Channel_3", "STD_LockingState_1"),
        new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
        new ConstantLabelAttribute("DeviceModelResources", "FailureMode", "98e9d5fb-918b-350e-4566-456178778985", "Failure mode", "Previous: Fehlerbehandlung, Falls ein Fehler am Eingang vorliegt, wird der Summenzähler gemäß der Einstellung der Fehlerbe-handlung behandelt."),
        new ConstantHelpAttribute("DeviceModelResources", "FailureModeTotalizer_TT", "b5ca03ea-f4ee-5fa0-b1e2-cddee3cfbe72", "Define totalizer behavior in alarm condition", "Previous: Fehlerbehandlung, Falls ein Fehler am Eingang vorliegt, wird der Summenzähler gemäß der Einstellung der Fehlerbe-handlung behandelt."),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.AUTHOR)
      };
    }

    /// <summary>
    /// NotPersistentAttribute comes first and there is no DatasetAffinityAttribute, so this mapping
    /// parameter is the only one here marked not persistent.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] TIC_MapSumMode_3_Attrs()
    {
      // RefreshParametersAttribute names both this parameter and TIC_SumMode_3, the field that
      // appears in no DependencyAttribute in this part of the class.
      return new DataObjectDecoratorAttributeBase[]
      {
        new NotPersistentAttribute(),
        new CommunicationConfigHARTAttribute(505, 2),
        new ConstantHelpLinkAttribute(""),
        new ConstantU16DefaultAttribute(33306),
        new ConstantEDDEnumeratedListAttribute(typeof (TotalizerMode_ENUM16)),
        new ConstraintAttribute(typeof (EDDEnumValidationRule)),
        new DependencyAttribute(typeof (TIC_MapSumMode_3_GlobalDep), "STD_LockingState_1"),
        new RefreshParametersAttribute("TIC_MapSumMode_3", "TIC_SumMode_3"),
        new ConstantLabelAttribute("DeviceModelResources", "OperatingModeTotalizerX_3", "7ff3ecf1-e0c8-a98b-c2ee-d7bef9aae6c6", "Operating mode totalizer 3", "Mapping of totalizer sum mode. Previously DEV_MapSumModeTIC1"),
        new ConstantHelpAttribute("DeviceModelResources", "TotalizerOperatingMode_TT", "c0e206f2-c7e3-8dab-c3de-cfd5cfc4d75b", "Select totalizer calculation mode", "Mapping of totalizer sum mode. Previously DEV_MapSumModeTIC1"),
        new UserLevelAttribute(UserLevelEnum.DEVELOPMENT, UserLevelEnum.AUTHOR)
      };
    }
  }
}
