/*
 * Adds module 5's identity entries and the first pulse/frequency state entries to the dataset
 * parameter container, as public data object fields and private static factories. Each factory
 * returns one array of decorator attributes for a parameter: HART communication settings, default,
 * validation constraint, a dependency rule with its source names, label, help and user level.
 * Sources are named by string, so a renamed field must also be renamed inside every dependency and
 * refresh array that names it. The module entries all hang off ModuleInfo_ActInstance and the
 * pulse/frequency entries off PulseFrequencyState_ActInstance, both reached through the
 * "$.Parameters." prefix.
 */
using System.Reflection;
using ZenbeFen.Components.CoDIA;

using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.DataObjectAttributes;
using EDDType = CoDIA.Extension.Frameworks.EDDDataObjects.EDDType;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	#region Parameter Container
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Listed as a dependency source by all seven MDI factories below, including the
		/// availability flag itself.
		/// </summary>
		public EDDU32DataObject ModuleInfo_ActInstance;

		/// <summary>
		/// Named as a source by the six other MDI factories; its own factory gives it the default
		/// 1.
		/// </summary>
		public EDDU8DataObject MDI_ModuleAvailable_5;

		/// <summary>
		/// First dependency source in each of the four PFS factories in this file.
		/// </summary>
		public EDDU32DataObject PulseFrequencyState_ActInstance;

		/// <summary>
		/// Unsigned 16-bit value; its factory declares the range 0 to 65535, so every value a
		/// ushort can hold is inside it.
		/// </summary>
		public EDDU16DataObject PFS_PulseSimulationValue_1;

		/// <summary>
		/// Appears in this file only in the refresh list of PFS_PulseSimulationValue_1.
		/// </summary>
		public EDDFloatDataObject PFS_FrequencySimulationValue_1;
		/// <summary>
		/// PFS_OperatingMode_1 is a source for all four PFS factories; PFS_FrequencyInputSelector_1
		/// is a source only for PFS_MapMeasuringModeFreq_1; the two simulation modes appear only in
		/// the refresh list.
		/// </summary>
		public EDDEnumerated16DataObject PFS_PulseInputSelector_1;
		public EDDEnumerated16DataObject PFS_StateSimulationMode_1;
		public EDDEnumerated16DataObject PFS_FrequencySimulationMode_1;
		public EDDEnumerated16DataObject PFS_OperatingMode_1;
		public EDDEnumerated16DataObject PFS_FrequencyInputSelector_1;
		/// <summary>
		/// Source for the three string identity entries and all four PFS entries, but not for the
		/// numeric revision, build number or availability entries.
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;

		/// <summary>
		/// Module identity parameters are registered through static attribute factories. The
		/// dependency paths starting with "$.Parameters." point at the container-level instance
		/// selector, while bare names point at sibling parameters of the same instance.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleBootloaderRevision_5_Attrs()
		{
			// The numeric identity entries carry DeviceReadableWritableAttribute(true, false) and
			// UserLevelValidityAttribute(3), and no ConstantRangeAttribute, so the U32MinMaxRule
			// constraint gets no explicit range from this set.
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute(true, false),
				new CommunicationConfigHARTAttribute((short)142, (byte)4),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstraintAttribute(typeof(U32MinMaxRule)),
				new DependencyAttribute(typeof(MDI_ModuleBootloaderRevision_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_5" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"BootloaderRevision", @"fb695c44-6247-0ea9-c5fe-accce1d9f5df", @"Bootloader revision", @"no description available"),
				new UserLevelValidityAttribute(3)
			};
		}

		/// <summary>
		/// String identity entry: it has no DeviceReadableWritableAttribute and uses
		/// UserLevelAttribute(3, 4) where the numeric entries use UserLevelValidityAttribute(3).
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleHardwareRevision_5_Attrs()
		{
			// The regex ^.{0,16}$ matches the EDDStringSizeAttribute(16) limit and also allows an
			// empty string. The default "- none -" has 8 characters and passes; a 17-character
			// value fails.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute((short)143, (byte)4),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstantStringDefaultAttribute(@"- none -"),
				new ConstantStringValidationRegexAttribute(@"^.{0,16}$"),
				new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				new EDDStringSizeAttribute(16),
				new DependencyAttribute(typeof(MDI_ModuleHardwareRevision_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_5", "STD_LockingState_1" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"HardwareRevision", @"f51b64d3-06f9-a5b2-9ff7-c6c1dfeae806", @"Hardware revision", @"no description available"),
				new UserLevelAttribute(3, 4)
			};
		}

		/// <summary>
		/// Same layout as MDI_ModuleHardwareRevision_5_Attrs; only the HART number and label
		/// differ.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleName_5_Attrs()
		{
			// The default, regex, size and dependency sources match the hardware revision entry,
			// so a change to those rules should be made in both, and in the serial number entry
			// too.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute((short)146, (byte)4),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstantStringDefaultAttribute(@"- none -"),
				new ConstantStringValidationRegexAttribute(@"^.{0,16}$"),
				new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				new EDDStringSizeAttribute(16),
				new DependencyAttribute(typeof(MDI_ModuleName_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_5", "STD_LockingState_1" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"ModuleName", @"9876918c-8c5b-2e23-5b84-60726c597191", @"Module name", @"no description available"),
				new UserLevelAttribute(3, 4)
			};
		}

		/// <summary>
		/// Every other module-info parameter lists this flag as a dependency, so its visibility and
		/// validity decide whether they are evaluated at all.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleAvailable_5_Attrs()
		{
			// Its sole source is the instance selector, so it does not wait on any sibling. It
			// uses UserLevelValidityAttribute(1) where the other module entries use 3, and it has
			// no NotVisibleAttribute.
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute(true, false),
				new CommunicationConfigHARTAttribute((short)155, (byte)4),
				new ConstantHelpLinkAttribute(""),
				new ConstantU8DefaultAttribute((byte)1),
				new ConstraintAttribute(typeof(U8MinMaxRule)),
				new DependencyAttribute(typeof(MDI_ModuleAvailable_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"ResourceAvailable", @"9bfde8f5-dafd-92ab-bde0-82d1be708393", @"Resource available", @"This parameter MUST have Visibility AccessLevel set to Operator since it is used in a lot of dependencies for  making  optional components visible or not, otherwise if the user level is lower some conditionals may not be evaluated dependening on the target system."),
				new UserLevelValidityAttribute(1)
			};
		}

		/// <summary>
		/// Numeric identity entry, checked by U16MinMaxRule where the two revision entries use
		/// U32MinMaxRule.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleFirmwareBuildNumber_5_Attrs()
		{
			// The sources are the instance selector and the availability flag, the same pair as
			// the bootloader and firmware revision entries.
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute(true, false),
				new CommunicationConfigHARTAttribute((short)156, (byte)4),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstraintAttribute(typeof(U16MinMaxRule)),
				new DependencyAttribute(typeof(MDI_ModuleFirmwareBuildNumber_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_5" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"BuildNumberSoftware", @"0037785a-4e5e-e423-fc02-b8c0e0c6e7f6", @"Build no. software", @"This number must be incremented each time a new firmware is compiled. At release time the last used value for that parameter must be documented on the SW checklist. A version change does not affect this counter it is incremented countinously."),
				new UserLevelValidityAttribute(3)
			};
		}

		/// <summary>
		/// By the formula in its label text, Main*10000 + Major*100 + Minor, version 1.2.3 gives
		/// 10000 + 200 + 3 = 10203.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleFirmwareRevision_5_Attrs()
		{
			// The U32MinMaxRule constraint gives the combined number room above the 65535 that a
			// U16 rule would cap it at.
			return new DataObjectDecoratorAttributeBase[]
			{
				new DeviceReadableWritableAttribute(true, false),
				new CommunicationConfigHARTAttribute((short)141, (byte)4),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstraintAttribute(typeof(U32MinMaxRule)),
				new DependencyAttribute(typeof(MDI_ModuleFirmwareRevision_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_5" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"SoftwareRevision", @"f32364e7-14ed-b5b2-9ff7-c6c1dfeae806", @"Software revision", @"Main *10000 + Major *100 + Minor"),
				new UserLevelValidityAttribute(3)
			};
		}

		/// <summary>
		/// String identity entry with the same regex, size and sources as the hardware revision and
		/// module name entries.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MDI_ModuleSerialNumber_5_Attrs()
		{
			// The default "AAFFFFAAFFF" has 11 characters, inside the 16-character limit that both
			// the regex and the size attribute set.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute((short)147, (byte)4),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstantStringDefaultAttribute(@"AAFFFFAAFFF"),
				new ConstantStringValidationRegexAttribute(@"^.{0,16}$"),
				new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				new EDDStringSizeAttribute(16),
				new DependencyAttribute(typeof(MDI_ModuleSerialNumber_5_GlobalDep),
					new string[] { "$.Parameters.ModuleInfo_ActInstance", "MDI_ModuleAvailable_5", "STD_LockingState_1" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"SerialNumber", @"9dec00f1-fae0-92b8-bbe7-c27866406f77", @"Serial number", @"no description available"),
				new UserLevelAttribute(3, 4)
			};
		}

		/// <summary>
		/// Not persisted and not visible; its HART attribute takes one argument where the module
		/// entries pass a second value of 4.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] PFS_MapMeasuringModeFreq_1_Attrs()
		{
			// Any new default has to stay a member of PFMeasuringMode_ENUM16, since
			// EDDEnumValidationRule is the constraint on this entry.
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new CommunicationConfigHARTAttribute((short)427),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("PFS_MapMeasuringModeFreq_1_1.html"),
				new ConstantU16DefaultAttribute((ushort)33106),
				new ConstantEDDEnumeratedListAttribute(typeof(PFMeasuringMode_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(PFS_MapMeasuringModeFreq_1_GlobalDep),
					new string[] { "$.Parameters.PulseFrequencyState_ActInstance", "PFS_FrequencyInputSelector_1", "PFS_OperatingMode_1", "STD_LockingState_1" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"MeasuringModeOutputX_1", @"2c487166-6762-c2b0-c8ec-7ed9dcb9b7c6", @"Measuring mode output 1", @"Mapping of measuring mode. Previously DEV_MapMeasuringModeFreq"),
				new ConstantHelpAttribute(@"DeviceModelResources", @"MeasuringModeOutput_TT", @"14666d73-512b-a0b7-cea1-e0d0c6a9ab06", @"Select measuring mode for output", @"Mapping of measuring mode. Previously DEV_MapMeasuringModeFreq"),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// This is the pulse counterpart of PFS_MapMeasuringModeFreq_1. It shares the same enum
		/// list and default, but it depends on PFS_PulseInputSelector_1 instead of the frequency
		/// selector.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] PFS_MapMeasuringModePulse_1_Attrs()
		{
			// Shares the resource key "MeasuringModeOutputX_1" and the text "Measuring mode output
			// 1" with the frequency mapping, but not its label id, so both show the same label.
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new CommunicationConfigHARTAttribute((short)428),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("PFS_MapMeasuringModePulse_1_1.html"),
				new ConstantU16DefaultAttribute((ushort)33106),
				new ConstantEDDEnumeratedListAttribute(typeof(PFMeasuringMode_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(PFS_MapMeasuringModePulse_1_GlobalDep),
					new string[] { "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "PFS_PulseInputSelector_1", "STD_LockingState_1" }),
				new ConstantLabelAttribute(@"DeviceModelResources", @"MeasuringModeOutputX_1", @"fe5e546b-7159-f3ea-c3f3-a2baeebad3ce", @"Measuring mode output 1", @"Mapping of measuring mode. Previsouly DEV_MapMeasuringModePulse"),
				new ConstantHelpAttribute(@"DeviceModelResources", @"MeasuringModeOutput_TT", @"2a497276-5a2e-fdb2-d5c5-c1e2c7c5b3d8", @"Select measuring mode for output", @"Mapping of measuring mode. Previsouly DEV_MapMeasuringModePulse"),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// Unlike the two mapping entries it is not marked NotPersistentAttribute, and it is the
		/// only factory here with a DatasetAffinityAttribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] PFS_StateMode_1_Attrs()
		{
			// The affinity attribute pairs the value 3 with the string constant
			// _String_UpDownloadDatasetParameter; its sources are the operating mode and locking
			// state without any input selector.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute((short)416),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("PFS_StateMode_1_1.html"),
				new ConstantU16DefaultAttribute((ushort)33004),
				new ConstantEDDEnumeratedListAttribute(typeof(StateMode_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(PFS_StateMode_1_GlobalDep),
					new string[] { "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "STD_LockingState_1" }),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute(@"DeviceModelResources", @"SwitchOutputFunction", @"c9edcffb-cce8-99b8-ce03-5473537f7d7c", @"Switch output function", @"no description available"),
				new ConstantHelpAttribute(@"DeviceModelResources", @"SwitchOutputFunction_TT", @"b9c403d1-e2de-a8bd-e4d6-ce9b8c6f61a3", @"Select function for switch output", @"no description available"),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// The only PFS entry here with a ConstantRangeAttribute and a RefreshParametersAttribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] PFS_PulseSimulationValue_1_Attrs()
		{
			// Its dependency sources include PFS_PulseSimulationMode_1, and its refresh list names
			// five simulation parameters, this one among them, so the pulse and frequency
			// simulation modes and values are grouped with the state simulation mode.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute((short)405),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("PFS_PulseSimulationValue_1_1.html"),
				new ConstantRangeAttribute((ushort)0, (ushort)65535),
				new ConstraintAttribute(typeof(U16MinMaxRule)),
				new DependencyAttribute(typeof(PFS_PulseSimulationValue_1_GlobalDep),
					new string[] { "$.Parameters.PulseFrequencyState_ActInstance", "PFS_OperatingMode_1", "PFS_PulseSimulationMode_1", "STD_LockingState_1" }),
				new RefreshParametersAttribute(new string[]
				{
					"PFS_FrequencySimulationMode_1"
					, "PFS_FrequencySimulationValue_1"
					, "PFS_PulseSimulationMode_1"
					, "PFS_PulseSimulationValue_1"
					, "PFS_StateSimulationMode_1"
				}),
				new ConstantLabelAttribute(@"DeviceModelResources", @"PulseValue_1", @"add20f00-0200-91a8-d0eb-b4d7b56e6843", @"Pulse value 1", @"Previous: WertSimulationImpuls, Hier wird die Anzahl Impulse vorgegeben, die während der Simulation ausgegeben werden."),
				new ConstantHelpAttribute(@"DeviceModelResources", @"PulseOutputValue_TT", @"fd585b07-f9cf-acc7-c8e7-f3cedcc69dec", @"Enter the number of pulses for simulation", @"Previous: WertSimulationImpuls, Hier wird die Anzahl Impulse vorgegeben, die während der Simulation ausgegeben werden."),
				new UserLevelAttribute(1, 2)
			};
		}

	}
	#endregion
}
