/*
 * Declares part of the device parameter container, with one field per parameter for modules 1 and
 * 2 and a bootloader revision field for module 3. Attributes alone describe each field: its HART
 * communication setting, default, range or regex constraint, resource label, user level and
 * dependency. Every information field lists its module's availability flag as a dependency input,
 * and the string fields also list STD_LockingState_1. Module 1 fields pass one argument to
 * CommunicationConfigHART, module 2 fields add 1 and the module 3 field adds 2, keeping the same
 * first argument as the matching field of another module.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
   ////////////////////////////////////////////////////////////////////////////////
   // ParametersContainer
   ////////////////////////////////////////////////////////////////////////////////
   /// <summary>
   /// This class is a wrappers for parameters, at runtime this class is filled
   /// containing parameters that are loaded as "EDD compatible" parameters in the
   /// communication system.
   /// </summary>
   public partial class DatasetParameterContainer : DataObjectContainerBase
   {
      ////////////////////////////////////////////////////////////////////////////
      // Parameters
      ////////////////////////////////////////////////////////////////////////////
      #region

      public EDDU32DataObject ModuleInfo_ActInstance;

      /// <summary>
      /// Availability flag for module 1, defaulting to 1 and bounded by U8MinMaxRule. Every module
      /// 1 field below names it in its dependency list. It uses UserLevelValidity(1), where the
      /// revision fields use 3.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantU8Default(1)]
      [Constraint(typeof(U8MinMaxRule))]
      [ConstantLabel("DeviceModelResources", "ResourceAvailable", "9bfde8f5-dafd-92ab-bde0-7ed1be708393", "Resource available", "This parameter MUST have Visibility AccessLevel set to Operator since it is used in a lot of dependencies for " +
      " making "+
      " optional components visible or not, otherwise if the user level is lower some conditionals may not be evaluated dependening on the target system.")]
      [UserLevelValidity(1)]
      [DeviceReadableWritable(true, false)]
      [CommunicationConfigHART(155)]
      public EDDU8DataObject MDI_ModuleAvailable_1;

      /// <summary>
      /// Module 2 counterpart of the flag above, with the same first HART argument (155) plus a
      /// second argument of 1. The label uses the same resource key as module 1 but a different
      /// identifier.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantU8Default(1)]
      [Constraint(typeof(U8MinMaxRule))]
      [ConstantLabel("DeviceModelResources", "ResourceAvailable", "9bfde8f5-dafd-92ab-bde0-7fd1be708393", "Resource available", "This parameter MUST have Visibility AccessLevel set to Operator since it is used in a lot of dependencies for " +
      " making "+
      " optional components visible or not, otherwise if the user level is lower some conditionals may not be evaluated dependening on the target system.")]
      [UserLevelValidity(1)]
      [DeviceReadableWritable(true, false)]
      [CommunicationConfigHART(155, 1)]
      public EDDU8DataObject MDI_ModuleAvailable_2;

      /// <summary>
      /// Module 3 availability flag, with no attributes in this declaration; only
      /// MDI_ModuleBootloaderRevision_3 names it as a dependency input.
      /// </summary>
      public EDDU8DataObject MDI_ModuleAvailable_3;

      /// <summary>
      /// The regex accepts 0 to 16 characters, which matches EDDStringSize(16). For example, the
      /// default "- none -" has 8 characters and passes, while a 17-character value fails
      /// StringRegexValidationMatchRule.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantStringValidationRegex("^.{0,16}$")]
      [Constraint(typeof(StringRegexValidationMatchRule))]
      [EDDStringSize(16)]
      [ConstantLabel("DeviceModelResources", "HardwareRevision", "f51764d3-06f9-a5b2-9ff7-c6c1dfeae806", "Hardware revision", "no description available")]
      [Dependency(typeof(MDI_ModuleHardwareRevision_1_GlobalDep), new[] { "MDI_ModuleAvailable_1", "STD_LockingState_1" })]
      [NotVisible]
      [ConstantStringDefault("- none -")]
      [UserLevel(3, 4)]
      [CommunicationConfigHART(143)]
      public EDDStringDataObject MDI_ModuleHardwareRevision_1;

      /// <summary>
      /// Has no attributes here, but every module 1 and module 2 string field names it by a string
      /// literal in its dependency list. Renaming the field therefore needs those strings changed
      /// by hand, because the compiler does not check them.
      /// </summary>
      public EDDBitEnumerated16DataObject STD_LockingState_1;

      /// <summary>
      /// Carries the same 16-character regex, size and default as the hardware revision field, with
      /// the attributes listed in a different order.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantLabel("DeviceModelResources", "ModuleName", "9876918c-8c57-2e23-5b84-60726c597191", "Module name", "no description available")]
      [Dependency(typeof(MDI_ModuleName_1_GlobalDep), new[] { "MDI_ModuleAvailable_1", "STD_LockingState_1" })]
      [NotVisible]
      [ConstantStringDefault("- none -")]
      [ConstantStringValidationRegex("^.{0,16}$")]
      [Constraint(typeof(StringRegexValidationMatchRule))]
      [UserLevel(3, 4)]
      [CommunicationConfigHART(146)]
      [EDDStringSize(16)]
      public EDDStringDataObject MDI_ModuleName_1;

      /// <summary>
      /// Bounded by U16MinMaxRule. Unlike the string fields, its dependency input is only the
      /// availability flag, not the locking state.
      /// </summary>
      [ConstantHelpLink("")]
      [Constraint(typeof(U16MinMaxRule))]
      [UserLevelValidity(3)]
      [Dependency(typeof(MDI_ModuleFirmwareBuildNumber_1_GlobalDep), new[] { "MDI_ModuleAvailable_1" })]
      [NotVisible]
      [DeviceReadableWritable(true, false)]
      [ConstantLabel("DeviceModelResources", "BuildNumberSoftware", "0037785a-4a5e-e423-fc02-b8c0e0c6e7f6", "Build no. software", "This number must be incremented each time a new firmware is compiled. At release time the last used value for that parameter must be documented on the SW checklist. A version change does not affect this counter it is incremented countinously.")]
      [CommunicationConfigHART(156)]
      public EDDU16DataObject MDI_ModuleFirmwareBuildNumber_1;

      /// <summary>
      /// The label encodes the revision as Main *10000 + Major *100 + Minor. For example, main 2,
      /// major 5 and minor 13 give 2*10000 + 5*100 + 13 = 20513, which is held in a U32 bounded by
      /// U32MinMaxRule.
      /// </summary>
      [ConstantHelpLink("")]
      [Constraint(typeof(U32MinMaxRule))]
      [UserLevelValidity(3)]
      [Dependency(typeof(MDI_ModuleFirmwareRevision_1_GlobalDep), new[] { "MDI_ModuleAvailable_1" })]
      [NotVisible]
      [DeviceReadableWritable(true, false)]
      [ConstantLabel("DeviceModelResources", "SoftwareRevision", "f31f64e7-14ed-b5b2-9ff7-c6c1dfeae806", "Software revision", "Main *10000 + Major *100 + Minor")]
      [CommunicationConfigHART(141)]
      public EDDU32DataObject MDI_ModuleFirmwareRevision_1;

      /// <summary>
      /// Its default string also fits within the 16-character regex and size limit. Like the other
      /// string fields, its dependency inputs are the availability flag and the locking state.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantStringValidationRegex("^.{0,16}$")]
      [Constraint(typeof(StringRegexValidationMatchRule))]
      [EDDStringSize(16)]
      [ConstantLabel("DeviceModelResources", "SerialNumber", "9dec00f1-fae0-92b8-bbe7-c278663c6f77", "Serial number", "no description available")]
      [Dependency(typeof(MDI_ModuleSerialNumber_1_GlobalDep), new[] { "MDI_ModuleAvailable_1", "STD_LockingState_1" })]
      [NotVisible]
      [ConstantStringDefault("AAFFFFAAFFF")]
      [UserLevel(3, 4)]
      [CommunicationConfigHART(147)]
      public EDDStringDataObject MDI_ModuleSerialNumber_1;

      /// <summary>
      /// Module 2 bootloader revision, sent with HART arguments 142 and 1. No module 1 bootloader
      /// field is declared in this part of the class.
      /// </summary>
      [ConstantHelpLink("")]
      [Constraint(typeof(U32MinMaxRule))]
      [ConstantLabel("DeviceModelResources", "BootloaderRevision", "fb695c41-6247-0ea9-c5fe-accce1d9f5df", "Bootloader revision", "no description available")]
      [UserLevelValidity(3)]
      [Dependency(typeof(MDI_ModuleBootloaderRevision_2_GlobalDep), new[] { "MDI_ModuleAvailable_2" })]
      [NotVisible]
      [DeviceReadableWritable(true, false)]
      [CommunicationConfigHART(142, 1)]
      public EDDU32DataObject MDI_ModuleBootloaderRevision_2;

      /// <summary>
      /// Module 2 counterpart of MDI_ModuleHardwareRevision_1 (HART 143, 1). It still names
      /// STD_LockingState_1 as its locking input, the same flag that module 1 uses.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantStringValidationRegex("^.{0,16}$")]
      [Constraint(typeof(StringRegexValidationMatchRule))]
      [EDDStringSize(16)]
      [ConstantLabel("DeviceModelResources", "HardwareRevision", "f51864d3-06f9-a5b2-9ff7-c6c1dfeae806", "Hardware revision", "no description available")]
      [Dependency(typeof(MDI_ModuleHardwareRevision_2_GlobalDep), new[] { "MDI_ModuleAvailable_2", "STD_LockingState_1" })]
      [NotVisible]
      [ConstantStringDefault("- none -")]
      [UserLevel(3, 4)]
      [CommunicationConfigHART(143, 1)]
      public EDDStringDataObject MDI_ModuleHardwareRevision_2;

      /// <summary>
      /// Module 2 counterpart of MDI_ModuleName_1 (HART 146, 1), with the same 16-character limit
      /// and the same shared locking input.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantLabel("DeviceModelResources", "ModuleName", "9876918c-8c58-2e23-5b84-60726c597191", "Module name", "no description available")]
      [Dependency(typeof(MDI_ModuleName_2_GlobalDep), new[] { "MDI_ModuleAvailable_2", "STD_LockingState_1" })]
      [NotVisible]
      [ConstantStringDefault("- none -")]
      [ConstantStringValidationRegex("^.{0,16}$")]
      [Constraint(typeof(StringRegexValidationMatchRule))]
      [UserLevel(3, 4)]
      [CommunicationConfigHART(146, 1)]
      [EDDStringSize(16)]
      public EDDStringDataObject MDI_ModuleName_2;

      /// <summary>
      /// Module 2 counterpart of the module 1 build number (HART 156, 1). Its only dependency input
      /// is MDI_ModuleAvailable_2.
      /// </summary>
      [ConstantHelpLink("")]
      [Constraint(typeof(U16MinMaxRule))]
      [UserLevelValidity(3)]
      [Dependency(typeof(MDI_ModuleFirmwareBuildNumber_2_GlobalDep), new[] { "MDI_ModuleAvailable_2" })]
      [NotVisible]
      [DeviceReadableWritable(true, false)]
      [ConstantLabel("DeviceModelResources", "BuildNumberSoftware", "0037785a-4b5e-e423-fc02-b8c0e0c6e7f6", "Build no. software", "This number must be incremented each time a new firmware is compiled. At release time the last used value for that parameter must be documented on the SW checklist. A version change does not affect this counter it is incremented countinously.")]
      [CommunicationConfigHART(156, 1)]
      public EDDU16DataObject MDI_ModuleFirmwareBuildNumber_2;

      /// <summary>
      /// Module 2 counterpart of the module 1 firmware revision (HART 141, 1), using the same
      /// Main/Major/Minor encoding within a U32.
      /// </summary>
      [ConstantHelpLink("")]
      [Constraint(typeof(U32MinMaxRule))]
      [UserLevelValidity(3)]
      [Dependency(typeof(MDI_ModuleFirmwareRevision_2_GlobalDep), new[] { "MDI_ModuleAvailable_2" })]
      [NotVisible]
      [DeviceReadableWritable(true, false)]
      [ConstantLabel("DeviceModelResources", "SoftwareRevision", "f32064e7-14ed-b5b2-9ff7-c6c1dfeae806", "Software revision", "Main *10000 + Major *100 + Minor")]
      [CommunicationConfigHART(141, 1)]
      public EDDU32DataObject MDI_ModuleFirmwareRevision_2;

      /// <summary>
      /// Module 2 counterpart of the module 1 serial number (HART 147, 1), with the same default
      /// and the same 16-character limit.
      /// </summary>
      [ConstantHelpLink("")]
      [ConstantStringValidationRegex("^.{0,16}$")]
      [Constraint(typeof(StringRegexValidationMatchRule))]
      [EDDStringSize(16)]
      [ConstantLabel("DeviceModelResources", "SerialNumber", "9dec00f1-fae0-92b8-bbe7-c278663d6f77", "Serial number", "no description available")]
      [Dependency(typeof(MDI_ModuleSerialNumber_2_GlobalDep), new[] { "MDI_ModuleAvailable_2", "STD_LockingState_1" })]
      [NotVisible]
      [ConstantStringDefault("AAFFFFAAFFF")]
      [UserLevel(3, 4)]
      [CommunicationConfigHART(147, 1)]
      public EDDStringDataObject MDI_ModuleSerialNumber_2;

      /// <summary>
      /// Module 3 bootloader revision (HART 142, 2). Its dependency list names
      /// ModuleInfo_ActInstance through the "$.Parameters." path prefix, while every other
      /// dependency name in this file is a bare field name. Its second input is
      /// MDI_ModuleAvailable_3.
      /// </summary>
      [ConstantHelpLink("")]
      [Constraint(typeof(U32MinMaxRule))]
      [ConstantLabel("DeviceModelResources", "BootloaderRevision", "fb695c42-6247-0ea9-c5fe-accce1d9f5df", "Bootloader revision", "no description available")]
      [UserLevelValidity(3)]
      [Dependency(typeof(MDI_ModuleBootloaderRevision_3_GlobalDep), new[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_3" })]
      [NotVisible]
      [DeviceReadableWritable(true, false)]
      [CommunicationConfigHART(142, 2)]
      public EDDU32DataObject MDI_ModuleBootloaderRevision_3;

      #endregion
   }
}
