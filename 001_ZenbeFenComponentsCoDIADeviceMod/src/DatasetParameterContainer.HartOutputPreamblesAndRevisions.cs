/*
 * Builds the attribute sets that describe a group of parameters of a HART device model to the
 * CoDIA data-object framework. Each method is a static, parameterless factory that returns a new
 * DataObjectDecoratorAttributeBase array on every call, so no array instance is shared between
 * callers. An array may combine a HART communication configuration number, a help link, a default
 * value, an allowed range, a constraint rule type, a dependency handler type with the parameter
 * names it lists, a dataset affinity, a localized label and a user level. Other parameters are
 * named only by string here, and several arrays use the _String_UpDownloadDatasetParameter member
 * of this partial container class.
 */
using System;

using CoDIA.Extension.DataTypeLib;
using CoDIA.Extension.Frameworks.DataObjects.Framework;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
	{


		#region Attributes
		/// <summary>
		/// The range 0 to 255 covers every value a System.Byte can hold, so this range and its
		/// U8MinMaxRule constraint leave no byte value outside the declared bounds. No default
		/// attribute is given, and the help link is an empty string. The dependency handler
		/// HO_BurstDevVarCode4_1_GlobalDep is declared with STD_LockingState_1 as its only listed
		/// parameter. DatasetAffinityAttribute gets the same two arguments as the other burst and
		/// event-category entries in this file.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_BurstDevVarCode4_1_Attrs()
		{
			// ConstantLabelAttribute is given a resource set name, a resource key, an identifier
			// string and two literal texts. The key BurstDeviceVariableCodeX_4 and the identifier
			// must stay distinct from those of the code 3 entry, whose identifier differs from
			// this one by only a few characters.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)375),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((System.Byte)(0)), ((System.Byte)(255))),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_BurstDevVarCode4_1_GlobalDep), "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstDeviceVariableCodeX_4", "3f145068-392d-939c-97d4-adc9baebbfda", "Burst device variable code 4", "Definbes the DV Codes for the Burst Message, if the Cmd include DV"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// The default of 5 lies inside the declared byte range of 2 to 20, so the default itself
		/// meets the range that U8MinMaxRule is attached beside. For example, changing the default
		/// to 1 or 21 would place it outside that range, while any value from 2 through 20 would
		/// keep the two attributes consistent. Like the burst codes, the dependency handler lists
		/// only STD_LockingState_1, and the help link names an HTML page.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_MinNrPreambleResp_1_Attrs()
		{
			// Each attribute in the array stands for one aspect of the parameter, so adding or
			// removing a line changes only that aspect. The label entry keeps the same
			// five-argument layout as the others, here with the key NumberOfPreambles.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)357),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_MinNrPreambleResp_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((System.Byte)(5))),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((System.Byte)(2)), ((System.Byte)(20))),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_MinNrPreambleResp_1_GlobalDep), "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "NumberOfPreambles", "acdb04d8-00db-8eab-d6eb-c8a2b5c9699e", "No. of preambles", "defines the number of preamble, that will be send before a Frame"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// The primary-variable value is a float with a dynamic default of 0 and the edit and
		/// display format "6.3f". Its FloatMinMaxRule constraint also gets 0.00001F, and no
		/// ConstantRangeAttribute is declared for it. CommunicationConfigHARTAttribute gets a
		/// second argument of true here, as only the PV and SV values in this file do. The
		/// dependency handler lists HO_PVSelector_1 and a long set of SU_ flow, temperature,
		/// conductivity and user factor and offset parameters. DynamicUnitAttribute supplies the
		/// unit label.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_PvValue_1_Attrs()
		{
			// DeviceReadableWritableAttribute is passed true and then false, as for the SV value
			// and the device revision. UserLevelValidityAttribute(1) takes the place of the
			// two-argument UserLevelAttribute used by most entries. No DatasetAffinityAttribute is
			// declared.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false),
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)361, true),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_PvValue_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(((System.Single)(0))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.3f"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-4037-1808-244d-13fb02c60334", "unit", "UNIT"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_PvValue_1_GlobalDep), "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "SU_MassFlow_1", "HO_PVSelector_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_Temperature_1", "SU_VolumeFlow_1"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "PV", "44468377-8326-c9e0-0211-14ec04021924", "Primary variable (PV)", "Value of the PV"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1),



			};
		}
		/// <summary>
		/// The unsigned 16-bit default of 4368 lies inside the declared range 0 to 65535, which is
		/// the full span of System.UInt16, so U16MinMaxRule has no narrower bounds than the type.
		/// The value is edited and displayed with the "#x" format. Its DependencyAttribute names a
		/// handler type but lists no parameters, unlike the other dependencies in this file.
		/// UserLevelAttribute gets (1,4), while the other two-argument user levels here get (1,2).
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_ExpandedDeviceType_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)1000),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_ExpandedDeviceType_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((System.UInt16)(4368))),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((System.UInt16)(0)), ((System.UInt16)(65535))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditFormatAttribute("#x"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDDisplayFormatAttribute("#x"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U16MinMaxRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_ExpandedDeviceType_1_GlobalDep)),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DeviceType", "bfc2ec03-ea03-9f9a-7b76-7b6635634c89", "Device type", "Replaces the Device Type from HART Revisions 7. The integer returned in bytes 1-2 of identity Commands. Device Type codes are controlled and must be allocated by the HCF."),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,4),



			};
		}
		/// <summary>
		/// The value is a 16-bit code whose allowed entries come from DiagEventCategory_ENUM16
		/// through ConstantEDDEnumeratedListAttribute, and EDDEnumValidationRule is the constraint
		/// type instead of a min-max rule, so no ConstantRangeAttribute is declared. The default is
		/// 192. NotVisibleAttribute is present, as in the pulse-output category but not in the
		/// electronics-temperature category. The dependency handler lists
		/// PulseFrequencyState_ActInstance as well as STD_LockingState_1.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_EventCategoryRangeFrequencyOut_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)1006),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_EventCategoryRangeFrequencyOut_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((System.UInt16)(192))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_EventCategoryRangeFrequencyOut_1_GlobalDep), "PulseFrequencyState_ActInstance", "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_442", "205d5477-5e87-0af9-0101-f2eae8ddccd8", "Event category 442", "no description available"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// Has the same shape as the code 4 entry: byte range 0 to 255, U8MinMaxRule, an empty help
		/// link, no default and a dependency on STD_LockingState_1. It differs only in the
		/// communication number (376 instead of 375), the dependency handler type, and the label
		/// key, identifier and text. Both arrays must be edited together if the attribute set of
		/// the burst codes changes.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_BurstDevVarCode3_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)376),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((System.Byte)(0)), ((System.Byte)(255))),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_BurstDevVarCode3_1_GlobalDep), "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "BurstDeviceVariableCodeX_3", "3f145068-392c-939c-96d4-adc9baebbfda", "Burst device variable code 3", "Definbes the DV Codes for the Burst Message, if the Cmd include DV"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// Shares the enumeration list, the EDDEnumValidationRule constraint, the default of 192,
		/// the dataset affinity and the user level with the two output event categories. Unlike
		/// them, it carries no NotVisibleAttribute, and its dependency handler lists only
		/// STD_LockingState_1, not PulseFrequencyState_ActInstance.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_EventCategoryElecTempLow_1_Attrs()
		{
			// The label key EventCategoryX_833 and its text differ from those of the two output
			// categories, which use 442 and 443. The description passed is the literal "no
			// description available", the same as in those two entries.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)1003),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_EventCategoryElecTempLow_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((System.UInt16)(192))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_EventCategoryElecTempLow_1_GlobalDep), "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_833", "4a321c2e-1849-74bb-dbac-c9d5e3e1a202", "Event category 833", "no description available"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// Mirrors the frequency-output category entry line for line. It differs in the
		/// communication number (1007 instead of 1006), the dependency handler type, and the label
		/// key and identifier. NotVisibleAttribute and the extra PulseFrequencyState_ActInstance
		/// dependency apply here too.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_EventCategoryRangePulseOut_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)1007),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_EventCategoryRangePulseOut_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(((System.UInt16)(192))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_EventCategoryRangePulseOut_1_GlobalDep), "PulseFrequencyState_ActInstance", "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_443", "1862794e-3033-95eb-d5db-ed8fe7eabfec", "Event category 443", "no description available"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// The device revision has a byte default of 2, shown and edited in "#x" format, with
		/// U8MinMaxRule as its constraint type. It declares no ConstantRangeAttribute, no
		/// DependencyAttribute and no DatasetAffinityAttribute. Like the PV and SV values, it
		/// passes true and then false to DeviceReadableWritableAttribute and uses
		/// UserLevelValidityAttribute(1).
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_RevDevice_1_Attrs()
		{
			// The label key DeviceRevision and the literal texts "Device revision" and "Device
			// Revision" are passed as they stand. The identifier string must stay unique among the
			// label entries.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false),
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)364),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_RevDevice_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU8DefaultAttribute(((System.Byte)(2))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditFormatAttribute("#x"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDDisplayFormatAttribute("#x"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "DeviceRevision", "b1e9f158-8c6a-2f57-6b76-685f4c71839b", "Device revision", "Device Revision"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1),



			};
		}
		/// <summary>
		/// The assignment byte spans 0 to 255 with U8MinMaxRule and an empty help link. It is the
		/// only entry in this file with a RefreshParametersAttribute, which names HO_SvAssign_1 and
		/// HO_SVSelector_1. It declares no DatasetAffinityAttribute, though its dependency handler
		/// lists STD_LockingState_1 like the burst codes.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_SvAssign_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)368),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.ConstantRangeAttribute(((System.Byte)(0)), ((System.Byte)(255))),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.U8MinMaxRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_SvAssign_1_GlobalDep), "STD_LockingState_1"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute("HO_SvAssign_1", "HO_SVSelector_1"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "AssignSV", "53745586-6e99-3d4a-6982-672e16090d26", "Assign SV", "DV Code of the DV assigned to the SV"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1,2),



			};
		}
		/// <summary>
		/// The secondary-variable value repeats the PV entry's float default, "6.3f" format,
		/// FloatMinMaxRule argument, unit attribute and readable-writable flags. Its dependency
		/// list is wider, however. It names HO_SVSelector_1 in place of HO_PVSelector_1. It adds
		/// SU_UserCorrVolumeFactor_1, SU_UserCorrVolumeOffset_1, SU_UserMassFactor_1,
		/// SU_UserMassOffset_1, SU_UserVolumeFactor_1 and SU_UserVolumeOffset_1. It also adds
		/// TIC_TotUnit_1, TIC_TotUnit_2 and TIC_TotUnit_3. A change to one of these two lists does
		/// not carry over to the other.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] HO_SvValue_1_Attrs()
		{
			// CommunicationConfigHARTAttribute gets 369 with the second argument true, matching
			// the PV entry's form. The label key is SV, and the DynamicUnitAttribute identifier
			// differs from the PV one.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.DeviceReadableWritableAttribute(true, false),
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute((System.Int16)369, true),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("HO_SvValue_1_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(((System.Single)(0))),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.3f"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 0.00001F),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-403a-1808-244d-13fb02c60334", "unit", "UNIT"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(HO_SvValue_1_GlobalDep), "SU_Conductivity_1", "SU_CorrVolumeFlow_1", "SU_MassFlow_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1", "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_UserVolumeOffset_1", "HO_SVSelector_1", "SU_Temperature_1", "TIC_TotUnit_1", "TIC_TotUnit_2", "TIC_TotUnit_3", "SU_VolumeFlow_1"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "SV", "4446837a-8326-c9e0-0214-14ec04021924", "Secondary variable (SV)", "Value of the SV"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1),



			};
		}
        #endregion Attributes
    }

}
