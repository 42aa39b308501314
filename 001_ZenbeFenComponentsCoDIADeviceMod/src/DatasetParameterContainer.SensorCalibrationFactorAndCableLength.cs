/*
 * Builds, through static methods, the decorator attribute sets for a group of device parameters in
 * a partial parameter container, and declares fields for the parameters those sets refer to by
 * name. Each *_Attrs method combines settings such as a HART communication value, defaults,
 * ranges, display formats, units, validation rules, labels and user-level gates into one array.
 * Dependency attributes link a parameter to a dependency class and to the string names of other
 * fields, such as STD_LockingState_1 or LocalUserLevel. The names in those string arrays must
 * therefore match the fields here. The methods share no state, so their call order does not
 * matter.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
  using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
  using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
  using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
  using DataObjects = global::CoDIA.Extension.Frameworks.DataObjects.DataObjects;
  using EDDDataObjects = global::CoDIA.Extension.Frameworks.EDDDataObjects;

  public partial class DatasetParameterContainer : DataObjectContainerBase
  {
    public EDDI32DataObject LocalUserLevel;
    /// <summary>
    /// Listed by name as a dependency input of the CIP delimiter, together with STD_LockingState_1.
    /// It is the only set in this file whose dependency has two inputs.
    /// </summary>
    public EDDEnumerated16DataObject MID_SystemFilterMode_1;
    /// <summary>
    /// Named as the single dependency input of the bootloader-revision attributes, which are the
    /// only ones here to depend on it.
    /// </summary>
    public EDDU8DataObject MDI_ModuleAvailable_1;
    /// <summary>
    /// The most shared dependency input in this file: eight of the eleven attribute sets that carry
    /// a DependencyAttribute list this name. A rename would therefore touch every one of those
    /// arrays.
    /// </summary>
    public EDDBitEnumerated16DataObject STD_LockingState_1;
    /// <summary>
    /// Named as the dependency input of the coating sigma attributes, which are also the only set
    /// here to take their unit from a DynamicUnitAttribute rather than a constant one.
    /// </summary>
    public EDDEnumerated16DataObject SU_Conductivity_1;

    /// <summary>
    /// Enumerated parameter with the U16 default 33004. Its allowed entries come from
    /// CoatingMode_ENUM16 through a dynamic list, and EDDEnumValidationRule validates input against
    /// it. Its dependency reacts to LocalUserLevel, and it is marked not printable at Expert level.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_CoatingMode_1_Attrs()
    {
      // A new array and new attribute instances are created on every call, so two calls never
      // share the same objects; the other methods follow the same pattern.
      return new DataObjectDecoratorAttributeBase[]
               {
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(1018),
                 new ConstantHelpLinkAttribute(""),
                 new ConstantU16DefaultAttribute(33004),
                 new EDDDataObjects.Attributes.DynamicEDDEnumeratedListAttribute(typeof(CoatingMode_ENUM16)),
                 new ConstraintAttribute(typeof(EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
                 new
                   DependencyAttribute(typeof(MID_CoatingMode_1_GlobalDep), new[] {"LocalUserLevel"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingMode",
                                            "280d62f7-feea-7299-7ffd-abf0d2eae7db", "CoatingMode",
                                            "no description available"),
                 new EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Float parameter with DeviceReadableWritableAttribute(true, false) and a
    /// DynamicFloatDefaultAttribute seeded with 0f rather than a constant default. Its unit is
    /// resolved through DynamicUnitAttribute, and its dependency watches SU_Conductivity_1. The
    /// user level is given as a UserLevelValidityAttribute at Expert level, unlike the
    /// UserLevelAttribute used by most of the other sets.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_CoatingSigmaCoating_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new EDDDataObjects.DeviceReadableWritableAttribute(true, false),
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(1025),
                 new ConstantHelpLinkAttribute(""),
                 new DynamicFloatDefaultAttribute(0f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DynamicUnitAttribute("DeviceModelResources", "_unit", "6f85bab7-b493-5f5a-765b-6b7364687f4c", "unit",
                                          "UNIT"),
                 new
                   DependencyAttribute(typeof(MID_CoatingSigmaCoating_1_GlobalDep), new[] {"SU_Conductivity_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingSigmaCoating",
                                            "4eb4bf79-6968-ecfe-1e42-21421b3e1260", "CoatingSigmaCoating",
                                            "no description available"),
                 new EDDDataObjects.Attributes.UserLevelValidityAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Float with the constant default 1000f inside the range 0 to 3.0E+38, so negative entries lie
    /// outside the range. The 6.4f display format shows the default as 1000.0000. Unlike its
    /// neighbours, it passes the raw number 5 to UserLevelAttribute instead of a UserLevelEnum
    /// member.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_DemoModeEPDValue_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(729),
                 new ConstantHelpLinkAttribute(""),
                 new ConstantFloatDefaultAttribute(1000f),
                 new DataObjects.Attributes.ConstantRangeAttribute(0f, 3.0E+38f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstantUnitAttribute("DeviceModelResources", "Ohm_Ohm", "53677b7a-7675-374b-6764-3463614b8023",
                                           "Ohm", "UNIT"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DependencyAttribute(typeof(MID_DemoModeEPDValue_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DemoModeEPDValue",
                                            "2f2d4b4f-382e-c6f4-1f53-1315349ec405", "DemoModeEPDValue",
                                            "Resistance value between E1, E2 or EPD and GND electrode which is simulated in demo mode."),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute(5)
               };
    }

    /// <summary>
    /// Minimal float set with no label, unit, default, range or dependency. It has only the
    /// read/write flags, a HART value, a display format, the float rule and an Expert validity
    /// gate. MID_CoilHighRegulationError_1_Attrs has the same shape and differs only in its HART
    /// value.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_VCore_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new EDDDataObjects.DeviceReadableWritableAttribute(true, false),
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(868),
                 new ConstantHelpLinkAttribute(""),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new
                   EDDDataObjects.Attributes.UserLevelValidityAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Float with the default 32768f, which is 2^15. Its range of -3.0E+38 to 3.0E+38 covers almost
    /// the whole float span, since float.MaxValue is about 3.4E+38. The unit is volts, the
    /// dependency watches STD_LockingState_1, and the user level is Expert.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_DACOffset_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(850),
                 new ConstantHelpLinkAttribute(""),
                 new ConstantFloatDefaultAttribute(32768f),
                 new DataObjects.Attributes.ConstantRangeAttribute(-3.0E+38f, 3.0E+38f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "53968a67-7f6a-cad5-0205-ded9f1fb0a32", "V",
                                           "UNIT"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DependencyAttribute(typeof(MID_DACOffset_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_DAC Offset",
                                            "c1e605eb-d0e4-688a-93b6-96b0bfb9dbdf", "DAC Offset",
                                            "offset parameter of the intern DAC"),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Calibration factor with the default 1f and the range 0.01 to 3.4E+38, so a value of 0 or
    /// below falls outside the range. The 6.5f format shows the default as 1.00000. It is the only
    /// set here with a non-empty help link. It is one of the two sets that pass two levels to
    /// UserLevelAttribute, here Operator and Expert.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_CalibrationFactor_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new CommunicationConfigHARTAttribute(702), new ConstantHelpLinkAttribute("MID_CalibrationFactor_1_1.html"),
                 new ConstantFloatDefaultAttribute(1f), new DataObjects.Attributes.ConstantRangeAttribute(0.01f, 3.4E+38f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.5f"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DependencyAttribute(typeof(MID_CalibrationFactor_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "CalibrationFactor",
                                            "b2f2ef09-fce0-99ad-c9d5-b4bab4cdbb92", "Calibration factor",
                                            "Volumeflow calibration factor."),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Operator,
                                        (int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Voltage value with a range of -3.0E+38 to 3.0E+38 and no default attribute. Apart from the
    /// HART value (818 against 817), the label and the unit's identifier string, it has the same
    /// attributes as MID_OffsetLowDifference_1_Attrs.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_OffsetHighDifference_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(818),
                 new ConstantHelpLinkAttribute(""),
                 new DataObjects.Attributes.ConstantRangeAttribute(-3.0E+38f, 3.0E+38f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "ad89937a-897a-313b-7475-72607b5a4966", "V",
                                           "UNIT"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DependencyAttribute(typeof(MID_OffsetHighDifference_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Offs. high diff.",
                                            "1a23605f-5b23-c71d-1766-01f43d44343d", "Offs. high diff.",
                                            "no description available"),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Same attribute shape as the VCore set above: read/write flags, format 6.4f, the float rule
    /// with 1e-05f and an Expert validity gate. There is no label, range or dependency.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_CoilHighRegulationError_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new EDDDataObjects.DeviceReadableWritableAttribute(true, false),
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(866),
                 new ConstantHelpLinkAttribute(""),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new
                   EDDDataObjects.Attributes.UserLevelValidityAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Unsigned 16-bit counterpart of the minimal float sets. It uses U16MinMaxRule with no extra
    /// argument and has no display format, label, range, default or dependency.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_PWMCP_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new EDDDataObjects.DeviceReadableWritableAttribute(true, false),
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(858),
                 new ConstantHelpLinkAttribute(""),
                 new ConstraintAttribute(typeof(U16MinMaxRule)),
                 new
                   EDDDataObjects.Attributes.UserLevelValidityAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Voltage offset paired with the high-difference set above, using HART value 817. Like that
    /// set, it has no default attribute and its dependency watches STD_LockingState_1.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_OffsetLowDifference_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(817),
                 new ConstantHelpLinkAttribute(""),
                 new DataObjects.Attributes.ConstantRangeAttribute(-3.0E+38f, 3.0E+38f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.4f"),
                 new ConstantUnitAttribute("DeviceModelResources", "Volt_V", "5d996f9f-867a-3048-677e-6762752c7761", "V",
                                           "UNIT"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DependencyAttribute(typeof(MID_OffsetLowDifference_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Offs. low diff.",
                                            "d5596b55-2a1f-1511-3deb-29364134daf1", "Offs. low diff.",
                                            "no description available"),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Hidden enumerated parameter: it carries NotVisibleAttribute but not NotPrintableAttribute.
    /// It has the U16 default 33106 and a constant list from SystemFilterCIPDelimiter_ENUM16. Its
    /// dependency watches both the locking state and the filter mode. DatasetAffinityAttribute
    /// passes MiscellaneousEnum.UpAndDownload, cast to uint, together with
    /// _String_UpDownloadDatasetParameter. The user level is Specialist.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_SystemFilterCIPDelimiter_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new CommunicationConfigHARTAttribute(728),
                 new EDDDataObjects.Attributes.NotVisibleAttribute(), new ConstantHelpLinkAttribute(""),
                 new ConstantU16DefaultAttribute(33106),
                 new EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(SystemFilterCIPDelimiter_ENUM16)),
                 new ConstraintAttribute(typeof(EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
                 new
                   DependencyAttribute(typeof(MID_SystemFilterCIPDelimiter_1_GlobalDep),
                                            new[] {"STD_LockingState_1", "MID_SystemFilterMode_1"}),
                 new
                   EDDDataObjects.Attributes.DatasetAffinityAttribute(
                   (uint) EDDI32DataObject.MiscellaneousEnum.UpAndDownload, _String_UpDownloadDatasetParameter),
                 new ConstantLabelAttribute("DeviceModelResources", "CIPFilterDelimiter",
                                            "fc5a5d36-6641-cd74-7dcd-c2f0e4e9b606", "CIP filter delimiter",
                                            "no description available"),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Specialist)
               };
    }

    /// <summary>
    /// U16 value with the default 32768, the midpoint of the declared range 0 to 65535. That range
    /// spans every possible ushort value, so the range attribute excludes no ushort input. It is
    /// locked through STD_LockingState_1 at Expert level.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_DesiredCoilLow_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new NotPrintableAttribute(),
                 new CommunicationConfigHARTAttribute(825), new ConstantHelpLinkAttribute(""),
                 new ConstantU16DefaultAttribute(32768),
                 new DataObjects.Attributes.ConstantRangeAttribute((ushort) 0, (ushort) 65535),
                 new ConstraintAttribute(typeof(U16MinMaxRule)),
                 new DependencyAttribute(typeof(MID_DesiredCoilLow_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Des. coil low",
                                            "1f3b5e69-0048-1a36-abc3-a095e9dbbaa9", "Des. coil low",
                                            "adjust value for coil current"),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Expert)
               };
    }

    /// <summary>
    /// Float from 0 to 200 in metres with no default attribute. The 6.1f format shows 12.34 as "
    /// 12.3", with one decimal place padded to six characters. Its DatasetAffinityAttribute passes
    /// the literal 1 as the first argument, where the CIP delimiter passes the cast UpAndDownload
    /// member. The two UserLevelAttribute arguments are Operator and Service.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MID_CableLength_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new CommunicationConfigHARTAttribute(726), new ConstantHelpLinkAttribute(""),
                 new DataObjects.Attributes.ConstantRangeAttribute(0f, 200f),
                 new EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.1f"),
                 new ConstantUnitAttribute("DeviceModelResources", "Meter_m", "5c899f9e-7f45-2a43-0204-fef80ffaef24",
                                           "m", "UNIT"),
                 new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05f),
                 new DependencyAttribute(typeof(MID_CableLength_1_GlobalDep), new[] {"STD_LockingState_1"}),
                 new EDDDataObjects.Attributes.DatasetAffinityAttribute(
                   1, _String_UpDownloadDatasetParameter),
                 new ConstantLabelAttribute("DeviceModelResources", "CableLength",
                                            "b1f7f39b-9585-003a-2a81-43646a4e6e79", "Cable length",
                                            "gibt bei getrenntvarianten die länge des kabels an. (für verbesserte Leitfähigkeitsmessung notwendig)"),
                 new
                   EDDDataObjects.Attributes.UserLevelAttribute((int) EDDI32DataObject.UserLevelEnum.Operator,
                                        (int) EDDI32DataObject.UserLevelEnum.Service)
               };
    }

    /// <summary>
    /// Hidden 32-bit unsigned value checked by U32MinMaxRule, with
    /// DeviceReadableWritableAttribute(true, false). Its dependency watches MDI_ModuleAvailable_1.
    /// It is gated by UserLevelValidityAttribute at Specialist level rather than by a
    /// UserLevelAttribute.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] MDI_ModuleBootloaderRevision_1_Attrs()
    {
      return new DataObjectDecoratorAttributeBase[]
               {
                 new EDDDataObjects.DeviceReadableWritableAttribute(true, false),
                 new CommunicationConfigHARTAttribute(142), new EDDDataObjects.Attributes.NotVisibleAttribute(),
                 new ConstantHelpLinkAttribute(""), new ConstraintAttribute(typeof(U32MinMaxRule)),
                 new
                   DependencyAttribute(typeof(MDI_ModuleBootloaderRevision_1_GlobalDep), new[] {"MDI_ModuleAvailable_1"}),
                 new ConstantLabelAttribute("DeviceModelResources", "BootloaderRevision",
                                            "fb695c40-6247-0ea9-c5fe-accce1d9f5df", "Bootloader revision",
                                            "no description available"),
                 new
                   EDDDataObjects.Attributes.UserLevelValidityAttribute((int) EDDI32DataObject.UserLevelEnum.Specialist)
               };
    }
  }
}
