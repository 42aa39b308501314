/*
 * Declares the data objects for pulse and frequency output settings, unit selections and locking
 * state, and a set of static factories that each return the decorator attributes for one
 * parameter. These attributes set the parameter's HART communication number, visibility, default,
 * range, unit, display format, label, help, validation rule, dependencies, dataset affinity and
 * user level. The strings passed to each DependencyAttribute name fields declared in the
 * Parameters region. A field rename therefore also needs a matching edit inside those string
 * arrays, because nothing ties the names together at compile time.
 */
using System;

using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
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
   public partial class DatasetParameterContainer : DataObjectContainerBase
   {
      
      #region Parameters
      /// <summary>
      /// The only input named in all four PFS dependency lists. There it is written as the path
      /// "$.Parameters.PulseFrequencyState_ActInstance" instead of a bare name, so a rename must
      /// update that path text as well.
      /// </summary>
      public EDDU32DataObject PulseFrequencyState_ActInstance;
      /// <summary>
      /// Named only in the dependency list of PFS_FrequencyFailsafeValue_1_Attrs.
      /// </summary>
      public EDDEnumerated16DataObject PFS_FrequencyFailsafeMode_1;
      /// <summary>
      /// Named only in the PFS_PulseValue_1 dependency list. PFS_FrequencyInputSelector_1 is named
      /// in the other three PFS lists instead.
      /// </summary>
      public EDDEnumerated16DataObject PFS_PulseInputSelector_1;
      /// <summary>
      /// Listed as a dependency by all four PFS attribute pools.
      /// </summary>
      public EDDEnumerated16DataObject PFS_OperatingMode_1;
      public EDDEnumerated16DataObject PFS_FrequencyInputSelector_1;
      /// <summary>
      /// Bit-enumerated, so several flags can be set at once. Five pools list it as a dependency:
      /// failsafe frequency, pulse value, maximum frequency, UDL operation code and serial number.
      /// </summary>
      public EDDBitEnumerated16DataObject STD_LockingState_1;
      /// <summary>
      /// The nine SU_ fields feed only the PFS_PulseValue_1 dependency, which lists every one of
      /// them alongside the four PFS and state inputs.
      /// </summary>
      public EDDEnumerated16DataObject SU_CorrVolume_1;
      public EDDFloatDataObject SU_UserMassOffset_1;
      public EDDEnumerated16DataObject SU_Mass_1;
      public EDDFloatDataObject SU_UserCorrVolumeOffset_1;
      public EDDFloatDataObject SU_UserMassFactor_1;
      public EDDFloatDataObject SU_UserVolumeOffset_1;
      public EDDEnumerated16DataObject SU_Volume_1;
      public EDDFloatDataObject SU_UserCorrVolumeFactor_1;
      public EDDFloatDataObject SU_UserVolumeFactor_1;
      #endregion
   
      #region AttributePools
      /// <summary>
      /// Each pool method builds a new array on every call, so no caller shares or alters another's
      /// attribute instances. This pool has no default or range attribute, so FloatMinMaxRule is
      /// its only value check. That rule gets the same 1E-05f argument used in all four float pools
      /// here.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] PFS_OverallSignalDamping_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(425),
            new NotVisibleAttribute(),
            new ConstantHelpLinkAttribute("PFS_OverallSignalDamping_1_1.html"),
            new ConstantEDDEditDisplayFormatAttribute("6.4f"),
            new ConstantUnitAttribute("DeviceModelResources", "Second_s", "b48b92a4-8183-0c46-6f80-7d6a7c56418a", "s", "UNIT"),
            new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
            new DependencyAttribute(typeof(PFS_OverallSignalDamping_1_GlobalDep), new String[]{"$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1"}),
            new ConstantLabelAttribute("DeviceModelResources", "ResponseTime", "b0baf202-0cf6-ac8f-bce1-c6e3db6f645c", "Response time", "no description available"),
            new ConstantHelpAttribute("DeviceModelResources", "ResponseTime_TT", "86e70911-f0f1-7fab-c3e9-eacfdbaa958a", "Specifies how quickly the output reaches the measured value change of 63 % of 100 % of the measured value change", "no description available"),
            new UserLevelValidityAttribute(1)
         };
      }
      /// <summary>
      /// The range runs 0 to 12500 with a default of 0, so a fresh value sits at the lower bound.
      /// The unit is fixed to Hz. Its dependency list has five names, one more than the
      /// maximum-frequency pool because it adds PFS_FrequencyFailsafeMode_1.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] PFS_FrequencyFailsafeValue_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new CommunicationConfigHARTAttribute(388),
            new NotVisibleAttribute(),
            new ConstantHelpLinkAttribute("PFS_FrequencyFailsafeValue_1_1.html"),
            new ConstantFloatDefaultAttribute(0F),
            new ConstantRangeAttribute(0F, 12500F),
            new ConstantEDDEditDisplayFormatAttribute("6.0f"),
            new ConstantUnitAttribute("DeviceModelResources", "Hertz_Hz", "82fab912-8983-3b46-686c-665d80806e8c", "Hz", "UNIT"),
            new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
            new DependencyAttribute(typeof(PFS_FrequencyFailsafeValue_1_GlobalDep), new String[]{"$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencyFailsafeMode_1", "PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1", "STD_LockingState_1"}),
            new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
            new ConstantLabelAttribute("DeviceModelResources", "FailureFrequencyValue", "210d760a-5165-2026-c9eb-8fd1cee404ee", "Failure frequency", "Previous: WertStoerpegel, Wert Störpegel ist eine Fehlerfrequenz, die der Frequenzausgang in einer Alarmsituation ausgibt, wenn das Fehlerverhalten „STÖRPEGEL“ gewählt wurde."),
            new ConstantHelpAttribute("DeviceModelResources", "FailureFrequency_TT", "d86b1a49-47ef-b0b8-cdb2-d8c2f1f5d3fa", "Enter frequency output value in alarm condition", "Previous: WertStoerpegel, Wert Störpegel ist eine Fehlerfrequenz, die der Frequenzausgang in einer Alarmsituation ausgibt, wenn das Fehlerverhalten „STÖRPEGEL“ gewählt wurde."),
            new UserLevelAttribute(1, 2)
         };
      }
      /// <summary>
      /// Unlike the two frequency pools, the default, range and unit here use Dynamic attributes
      /// rather than Constant ones. The unit's resource key is "_unit" with fallback text "unit".
      /// The starting range spans Single.MinValue to Single.MaxValue, so it admits any finite
      /// float. Its dependency list has thirteen names, the longest in this class.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] PFS_PulseValue_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new CommunicationConfigHARTAttribute(406),
            new NotVisibleAttribute(),
            new ConstantHelpLinkAttribute("PFS_PulseValue_1_1.html"),
            new DynamicFloatDefaultAttribute(0F),
            new DynamicRangeAttribute(Single.MinValue, Single.MaxValue),
            new ConstantEDDEditDisplayFormatAttribute("6.5f"),
            new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
            new DynamicUnitAttribute("DeviceModelResources", "_unit", "1f81a0a4-898b-171e-3646-14182f0b091e", "unit", "UNIT"),
            new DependencyAttribute(typeof(PFS_PulseValue_1_GlobalDep), new String[]{"$.Parameters.PulseFrequencyState_ActInstance", "SU_CorrVolume_1", "SU_Mass_1", "PFS_OperatingMode_1", "PFS_PulseInputSelector_1", "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "SU_Volume_1"}),
            new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
            new ConstantLabelAttribute("DeviceModelResources", "ValuePerPulse", "bbed0df1-8c57-312e-578c-63715f6e7b65", "Value per pulse", "Previous: Impulswertigkeit, Dem Parameter wird der Wert der Führungsgröße zugewiesen, bei deren Erreichen jeweils ein Impuls ausgegeben wird."),
            new ConstantHelpAttribute("DeviceModelResources", "ValuePerPulse_TT", "b902f8f0-a5ca-1e46-6e86-78537b6d4a95", "Enter measured value at which a pulse is output", "Previous: Impulswertigkeit, Dem Parameter wird der Wert der Führungsgröße zugewiesen, bei deren Erreichen jeweils ein Impuls ausgegeben wird."),
            new UserLevelAttribute(1, 2)
         };
      }
      /// <summary>
      /// The default of 10000 equals the top of the 0 to 10000 range, so an unchanged value sits at
      /// the upper bound. Apart from that, the pool matches the failsafe-frequency pool without the
      /// failsafe-mode dependency.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] PFS_FrequencyMaxFrequency_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new CommunicationConfigHARTAttribute(390),
            new NotVisibleAttribute(),
            new ConstantHelpLinkAttribute("PFS_FrequencyMaxFrequency_1_1.html"),
            new ConstantFloatDefaultAttribute(10000F),
            new ConstantRangeAttribute(0F, 10000F),
            new ConstantEDDEditDisplayFormatAttribute("6.0f"),
            new ConstantUnitAttribute("DeviceModelResources", "Hertz_Hz", "b0e3f297-985d-3a4a-737c-756a7784685e", "Hz", "UNIT"),
            new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
            new DependencyAttribute(typeof(PFS_FrequencyMaxFrequency_1_GlobalDep), new String[]{"$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1", "STD_LockingState_1"}),
            new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
            new ConstantLabelAttribute("DeviceModelResources", "MaximumValueFrequencyRange", "e949603b-756b-fe12-2a56-2240ebcfd8f5", "Maximum frequency value", "Previous: EndFrequenz, Mit dem Parameter wird für den Frequenzausgang eine Endfrequenz festgelegt."),
            new ConstantHelpAttribute("DeviceModelResources", "MaximumFrequencyValue_TT", "1d363e78-7730-0f0c-0eee-dadbece9d6c1", "Enter maximum frequency", "Previous: EndFrequenz, Mit dem Parameter wird für den Frequenzausgang eine Endfrequenz festgelegt."),
            new UserLevelAttribute(1, 2)
         };
      }
      /// <summary>
      /// This is the only pool whose CommunicationConfigHARTAttribute gets a second argument
      /// (true). The default of 0 has no flags set. EDDBitEnumValidationRule checks values against
      /// the flags listed by LockingStates_BIT_ENUM16.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_LockingState_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(95, true),
            new ConstantHelpLinkAttribute("STD_LockingState_1_1.html"),
            new ConstantU16DefaultAttribute(0),
            new ConstantEDDBitEnumeratedListAttribute(typeof(LockingStates_BIT_ENUM16)),
            new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
            new ConstantLabelAttribute("DeviceModelResources", "LockingStatus", "9fdcf9fc-17fe-3417-466c-5969716a7b94", "Locking status", "Gibt den Zustand des von den Benutzerrollen unabhängigen Schreibschutzes an."),
            new ConstantHelpAttribute("DeviceModelResources", "LockingStatus_TT", "a8ee041c-f8d8-5b89-4e7c-7065776d7979", "Indicates the write protection with the highest priority that is currently active", "Gibt den Zustand des von den Benutzerrollen unabhängigen Schreibschutzes an."),
            new UserLevelValidityAttribute(1)
         };
      }
      /// <summary>
      /// The default "2.02.00" plus nine trailing spaces is exactly 16 characters, which matches
      /// EDDStringSizeAttribute(16) and the regex ^.{0,16}$. A value of 17 characters fails
      /// StringRegexValidationMatchRule. Under default .NET regex options, '.' does not match a
      /// line feed, so the length check also limits which characters are allowed.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_ENPVersion_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(86),
            new ConstantHelpLinkAttribute("STD_ENPVersion_1_1.html"),
            new ConstantStringDefaultAttribute("2.02.00         "),
            new ConstantStringValidationRegexAttribute("^.{0,16}$"),
            new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
            new EDDStringSizeAttribute(16),
            new ConstantLabelAttribute("DeviceModelResources", "ENPVersion", "c67e9395-8c57-342b-3570-394a655f72a0", "ENP version", "no description available"),
            new UserLevelValidityAttribute(1)
         };
      }
      /// <summary>
      /// Follows the same string pattern as the version pool, with 32 as the limit in both the size
      /// attribute and the regex. The default is padded with trailing spaces. Of the string pools,
      /// only this one carries a help attribute as well as a label.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceTag_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(85),
            new ConstantHelpLinkAttribute("STD_ENPDeviceTag_1_1.html"),
            new ConstantStringDefaultAttribute("Promag 100                      "),
            new ConstantStringValidationRegexAttribute("^.{0,32}$"),
            new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
            new EDDStringSizeAttribute(32),
            new ConstantLabelAttribute("DeviceModelResources", "DeviceTag", "afdf897b-8e8d-3417-4664-485b5c3d6e89", "Device tag", "no description available"),
            new ConstantHelpAttribute("DeviceModelResources", "DeviceTag_TT", "abddd6e7-8779-0735-466b-62504a606e89", "Enter tag for measuring point", "no description available"),
            new UserLevelValidityAttribute(1)
         };
      }
      /// <summary>
      /// The default of 33114 must be one of the entries of UDLOperationCode_ENUM16, because
      /// EDDEnumValidationRule checks the value against that list. A change to either side must
      /// keep them consistent. The pool depends only on STD_LockingState_1 and, unlike most STD
      /// pools, has no DeviceReadableWritableAttribute.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_UDLOperationCode_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new CommunicationConfigHARTAttribute(114),
            new ConstantHelpLinkAttribute(""),
            new ConstantU16DefaultAttribute(33114),
            new ConstantEDDEnumeratedListAttribute(typeof(UDLOperationCode_ENUM16)),
            new ConstraintAttribute(typeof(EDDEnumValidationRule)),
            new DependencyAttribute(typeof(STD_UDLOperationCode_1_GlobalDep), new String[]{"STD_LockingState_1"}),
            new ConstantLabelAttribute("DeviceModelResources", "UDLOperation", "a6e6fd03-fd09-81c4-b985-520c4e3a5870", "UDL operation", "no description available"),
            new UserLevelAttribute(1)
         };
      }
      /// <summary>
      /// The only pool with NotPersistentAttribute. It works at 32-bit width throughout: a U32
      /// default, a BIT_ENUM32 list and EDDBitEnumValidationRule to check set flags against that
      /// list.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_LanguagesSupported_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new NotPersistentAttribute(),
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(90),
            new ConstantHelpLinkAttribute(""),
            new ConstantU32DefaultAttribute(1830911),
            new ConstantEDDBitEnumeratedListAttribute(typeof(LanguagesSupported_BIT_ENUM32)),
            new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
            new ConstantLabelAttribute("DeviceModelResources", "LanguagesSupported", "12e8feef-04fd-aac8-ac0a-bfccdfa0ecd1", "Languages supported", "no description available"),
            new UserLevelValidityAttribute(1)
         };
      }
      /// <summary>
      /// A minimal pool with no label, help, range or unit. U16MinMaxRule is given no extra
      /// argument, and the default is 1.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_UDLRevision_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(126),
            new ConstantHelpLinkAttribute(""),
            new ConstantU16DefaultAttribute(1),
            new ConstraintAttribute(typeof(U16MinMaxRule)),
            new UserLevelValidityAttribute(1)
         };
      }
      /// <summary>
      /// The default string is 11 characters, which fits EDDStringSizeAttribute(11) and the regex
      /// ^.{0,11}$. Its UserLevelAttribute(1, 4) differs from the (1, 2) used by the PFS pools. It
      /// depends on STD_LockingState_1, like the UDL operation code.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceSerialNumber_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new CommunicationConfigHARTAttribute(82),
            new ConstantHelpLinkAttribute("STD_ENPDeviceSerialNumber_1_1.html"),
            new ConstantStringDefaultAttribute("79AFFF16000"),
            new ConstantStringValidationRegexAttribute("^.{0,11}$"),
            new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
            new EDDStringSizeAttribute(11),
            new DependencyAttribute(typeof(STD_ENPDeviceSerialNumber_1_GlobalDep), new String[]{"STD_LockingState_1"}),
            new ConstantLabelAttribute("DeviceModelResources", "SerialNumber", "7fd7dcdf-0502-9fb3-a1e3-c5b4bab17b94", "Serial number", "no description available"),
            new UserLevelAttribute(1, 4)
         };
      }
      /// <summary>
      /// This pool has no default attribute. Its U8MinMaxRule constraint, like the U16 rule, takes
      /// no argument. UserLevelValidityAttribute is given 3 here, where every other pool that uses
      /// it passes 1.
      /// </summary>
      private static DataObjectDecoratorAttributeBase[] STD_CustomizedData_1_Attrs()
      {
         return new DataObjectDecoratorAttributeBase[]
         {
            new DeviceReadableWritableAttribute(true, false),
            new CommunicationConfigHARTAttribute(99),
            new ConstantHelpLinkAttribute(""),
            new ConstraintAttribute(typeof(U8MinMaxRule)),
            new ConstantLabelAttribute("DeviceModelResources", "Customized", "bbf804f0-d587-4947-4651-404f8b7d879b", "Customized", "Flag für Vorhandensein von kundenspezifisch vorbelegten Parametern (im Auslieferzustand)"),
            new UserLevelValidityAttribute(3)
         };
      }
      #endregion
   }
}
