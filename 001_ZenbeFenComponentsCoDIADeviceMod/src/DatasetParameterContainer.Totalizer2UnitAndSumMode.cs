/*
 * Supplies the partial DatasetParameterContainer with static factories, each building the
 * decorator attributes for one totalizer parameter: HART communication settings, default, range or
 * enumeration, validation constraint, unit, display text and user level. The parameters are linked
 * by name strings, not references. DependencyAttribute gives a rule type the names it reads, and
 * RefreshParametersAttribute lists names to re-read. TIC_TotUnit_2 is the hub: both totalizer 2
 * limits depend on it, and its offline-unit dependency names TIC_TotUnit_2_Local. The compiler
 * does not check these strings, so renaming a parameter means updating every matching string here
 * by hand.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Builds the mapped sum-mode parameter. It shares TotalizerMode_ENUM16, the default 33306
		/// and an identical two-name refresh list with TIC_SumMode_2, so changing the default or
		/// enumeration in only one lets the pair disagree. Unlike TIC_SumMode_2, it carries
		/// NotPersistentAttribute, has no DatasetAffinityAttribute and is not marked NotVisible.
		/// Its rule reads only STD_LockingState_1, not TIC_Channel_2.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_MapSumMode_2_Attrs()
		{
			// Each call creates a new array and new attribute objects, so no two parameters or
			// calls share attribute instances.
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPersistentAttribute(),
				new CommunicationConfigHARTAttribute(505,1),
				new ConstantHelpLinkAttribute(""),
				new ConstantU16DefaultAttribute(33306),
				new ConstantEDDEnumeratedListAttribute(typeof(TotalizerMode_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(TIC_MapSumMode_2_GlobalDep), "STD_LockingState_1"),
				new RefreshParametersAttribute("TIC_MapSumMode_2", "TIC_SumMode_2"),
				new ConstantLabelAttribute("DeviceModelResources", "OperatingModeTotalizerX_2", "7ff3ecf1-e0c7-a98b-c2ee-d7bef9aae6c5", "Operating mode totalizer 2", "Mapping of totalizer sum mode. Previously DEV_MapSumModeTIC1"),
				new ConstantHelpAttribute("DeviceModelResources", "TotalizerOperatingMode_TT", "c0e206f2-c6e3-8dab-c3de-cfd5cfc4d75b", "Select totalizer calculation mode", "Mapping of totalizer sum mode. Previously DEV_MapSumModeTIC1"),
				new UserLevelAttribute(1,2)
			};
		}

		/// <summary>
		/// Builds the Lo Lo alarm limit of totalizer 2. Its unit is dynamic, and
		/// TIC_LoLoLimit_2_GlobalDep is given TIC_TotUnit_2, the locking state and the six SU_User
		/// factor and offset parameters as inputs. The default -1.4E+21 lies inside the allowed
		/// range of -3.4E+38 to 3.4E+38. That range stays just within the largest finite float,
		/// about 3.4028235E+38.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_LoLoLimit_2_Attrs()
		{
			// Apart from the HART pair (496 here, 495 for TIC_LoLimit_2), the dependency rule
			// type, the resource key, the id and the label text, this list matches
			// TIC_LoLimit_2_Attrs entry for entry, so keeping them in step means editing both.
			// Neither has a ConstantHelpAttribute.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(496,1),
				new ConstantHelpLinkAttribute(""),
				new DynamicFloatDefaultAttribute(-1.4E+21f),
				new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f),
				new ConstantEDDEditDisplayFormatAttribute("6.5f"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
				new DynamicUnitAttribute("DeviceModelResources", "_unit", "4d97999f-9433-11fd-322d-27240c0a03f0", "unit", "UNIT"),
				new DependencyAttribute(typeof(TIC_LoLoLimit_2_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_2"),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "LoLoAlarm", "527e9886-5f85-224a-328f-2b7250775d28", "Lo Lo alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Der Wert von LO_LO_LIM repräsentiert dabei die untere Alarmgrenze. Der digitale Ausgang des Summenzähler wird aktiv falls HI_HI_LIM überschritten oder LO_LO_LIM unter-schritten ist."),
				new UserLevelAttribute(1,2)
			};
		}

		/// <summary>
		/// Builds the hidden unit parameter of totalizer 2, with default 1038 taken from
		/// TotalizerUnits_ENUM16. Its enumerated list is dynamic, unlike the constant lists of the
		/// mode and control parameters. Its global rule reads TIC_Channel_2, the locking state and
		/// the three SU_User text parameters.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_TotUnit_2_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(506,1),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("TIC_TotUnit_2_1.html"),
				new ConstantU16DefaultAttribute(1038),
				new DynamicEDDEnumeratedListAttribute(typeof(TotalizerUnits_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(TIC_TotUnit_2_GlobalDep), "TIC_Channel_2", "STD_LockingState_1", "SU_UserCorrVolumeText_1", "SU_UserMassText_1", "SU_UserVolumeText_1"),
				new RefreshParametersAttribute("TIC_LimitHysteresis_3", "TIC_Value_3", "DISP_Value03_100Percent_1", "TIC_HiLimit_3", "DISP_Value01_100Percent_1", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "DISP_Value01_0Percent_1", "TIC_HiHiLimit_3", "TIC_PresetQuantity_3", "HO_TvValue_1", "PFS_StateSwitchOffValue_1", "TIC_LoLoLimit_3", "TIC_LoLimit_3"),
				new DependencyAttribute(typeof(TIC_TotUnit_2_OfflineUnitDep), Placeholder.OfflineUnit, "TIC_TotUnit_2_Local", "TIC_LimitHysteresis_2", "TIC_LimitHysteresis_3", "TIC_Value_2", "TIC_Value_3", "DISP_Value03_100Percent_1", "TIC_HiLimit_2", "TIC_HiLimit_3", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "DISP_Value01_0Percent_1", "TIC_HiHiLimit_2", "TIC_HiHiLimit_3", "HO_TvValue_1", "DISP_Value01_100Percent_1", "TIC_PresetQuantity_2", "TIC_PresetQuantity_3", "HO_SvValue_1", "DISP_Value03_0Percent_1", "TIC_LoLoLimit_2", "TIC_LoLoLimit_3", "PFS_StateSwitchOffValue_1", "TIC_LoLimit_2", "TIC_LoLimit_3", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "DISP_InputSelector03_1", "HO_QVSelector_1", "PFS_LimitCheckSelector_1", "DISP_InputSelector01_1", "HO_TVSelector_1", "HO_SVSelector_1"),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "UnitTotalizer", "cb745686-8294-3f4f-3a8f-666783548c8d", "Unit totalizer", "Summenzählereinheit"),
				new ConstantHelpAttribute("DeviceModelResources", "TotalizerUnit_TT", "9f9fe186-8f8f-2c41-6b8f-727d4d7276a7", "Select process variable totalizer unit", "Summenzählereinheit"),
				new UserLevelAttribute(1,2)
			};
		}

		/// <summary>
		/// Builds TIC_TotUnit_2_Local. It repeats the default 1038, the dynamic
		/// TotalizerUnits_ENUM16 list and the enum constraint of TIC_TotUnit_2, but has no HART
		/// configuration, dependency, label or user level. Its only link here is being named in
		/// TIC_TotUnit_2's offline-unit dependency, so its default and enumeration match those of
		/// TIC_TotUnit_2 only while both are edited together.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_TotUnit_2_Local_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new ConstantHelpLinkAttribute(""),
				new ConstantU16DefaultAttribute(1038),
				new DynamicEDDEnumeratedListAttribute(typeof(TotalizerUnits_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule))
			};
		}

		/// <summary>
		/// Builds the hidden sum-mode parameter of totalizer 2. It and TIC_MapSumMode_2 each list
		/// both names for refresh. Its rule reads TIC_Channel_2 as well as the locking state. It
		/// takes the same DatasetAffinityAttribute arguments as the limit and unit parameters,
		/// which the mapped variant lacks.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_SumMode_2_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(492,1),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("TIC_SumMode_2_1.html"),
				new ConstantU16DefaultAttribute(33306),
				new ConstantEDDEnumeratedListAttribute(typeof(TotalizerMode_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(TIC_SumMode_2_GlobalDep), "TIC_Channel_2", "STD_LockingState_1"),
				new RefreshParametersAttribute("TIC_MapSumMode_2", "TIC_SumMode_2"),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "TotalizerOperationMode", "bcd5caef-f004-97ab-b6ee-6b7182328388", "Totalizer operation mode", "Previous: SummenZaehlerModus Die Auswahl der zu nutzenden Signalwerte für die eigentliche Summierungsfunktion wird über den Parameter Summenzählermodus definiert."),
				new ConstantHelpAttribute("DeviceModelResources", "TotalizerOperatingMode_TT", "a1bff6f4-f6dc-9ba5-d0ed-ccca3f756d96", "Select totalizer calculation mode", "Previous: SummenZaehlerModus Die Auswahl der zu nutzenden Signalwerte für die eigentliche Summierungsfunktion wird über den Parameter Summenzählermodus definiert."),
				new UserLevelAttribute(1,2)
			};
		}

		/// <summary>
		/// Builds the hidden control parameter of totalizer 2, with default 33310 from
		/// TotalizerControlMode_ENUM16. It is the only parameter here whose UserLevelAttribute
		/// takes the single argument 1 instead of 1 and 2. Its refresh list names itself and
		/// TIC_Value_2, so the totalizer value is listed for refresh alongside the control.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_Control_2_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(499,1),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("TIC_Control_2_1.html"),
				new ConstantU16DefaultAttribute(33310),
				new ConstantEDDEnumeratedListAttribute(typeof(TotalizerControlMode_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(TIC_Control_2_GlobalDep), "TIC_Channel_2", "STD_LockingState_1"),
				new RefreshParametersAttribute("TIC_Control_2", "TIC_Value_2"),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "ControlTotalizerX_2", "baeebbf8-c8f4-764f-588f-4d5a807e779a", "Control Totalizer 2", "Previous: SummenzaehlerSteuerung Die Summierfunktion lässt sich durch den Parameter Summenzähler_Steuerung steuern. Es besteht die Mög-lichkeit den Summenzähler zurückzusetzen, mit einem vordefinierten Wert zu initialisieren oder die eigentli-che Summierfunktion durchzuführen."),
				new ConstantHelpAttribute("DeviceModelResources", "ControlTotalizer_TT", "bab000d4-e3dd-3f47-7170-61748b697f94", "Control totalizer value", "Previous: SummenzaehlerSteuerung Die Summierfunktion lässt sich durch den Parameter Summenzähler_Steuerung steuern. Es besteht die Mög-lichkeit den Summenzähler zurückzusetzen, mit einem vordefinierten Wert zu initialisieren oder die eigentli-che Summierfunktion durchzuführen."),
				new UserLevelAttribute(1)
			};
		}

		/// <summary>
		/// Builds the Lo alarm limit of totalizer 2. It uses HART pair 495,1 and
		/// TIC_LoLimit_2_GlobalDep, with the same default, range, 6.5f format, constraint, dynamic
		/// unit and dependency inputs as TIC_LoLoLimit_2.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_LoLimit_2_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(495,1),
				new ConstantHelpLinkAttribute(""),
				new DynamicFloatDefaultAttribute(-1.4E+21f),
				new DynamicRangeAttribute(-3.4E+38f, 3.4E+38f),
				new ConstantEDDEditDisplayFormatAttribute("6.5f"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
				new DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-4033-11fd-2c4e-070b02c70334", "unit", "UNIT"),
				new DependencyAttribute(typeof(TIC_LoLimit_2_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_2"),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "LoAlarm", "59745686-7995-1747-4792-5706eefe1128", "Lo alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Die Grenzwerte der Warnmeldung stellen die Parameter HI_LIM bzw. LO_LIM dar."),
				new UserLevelAttribute(1,2)
			};
		}

		/// <summary>
		/// Builds the limit hysteresis of totalizer 3, the only parameter here whose rule depends
		/// on TIC_TotUnit_3 rather than TIC_TotUnit_2. It differs from the totalizer 2 limits in
		/// several ways: the HART pair ends in 2, the default is 0, the range is the narrower
		/// -3E+38 to 3E+38, and the edit format is 6.4f instead of 6.5f.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_LimitHysteresis_3_Attrs()
		{
			// Like the totalizer 2 limits, its rule also reads the six SU_User factor and offset
			// parameters. TIC_TotUnit_2 names this parameter in both its refresh list and its
			// offline-unit list.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(494,2),
				new ConstantHelpLinkAttribute(""),
				new DynamicFloatDefaultAttribute(0f),
				new DynamicRangeAttribute(-3E+38f, 3E+38f),
				new ConstantEDDEditDisplayFormatAttribute("6.4f"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
				new DynamicUnitAttribute("DeviceModelResources", "_unit", "73b594a9-7f46-4a74-7a9e-5a30362a2951", "unit", "UNIT"),
				new DependencyAttribute(typeof(TIC_LimitHysteresis_3_GlobalDep), "STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "LimitHysteresis", "d2d01200-14f0-bba9-cce8-905f5c688570", "Limit hysteresis", "Previous: LimitHysterese. Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Bei der Über- bzw. Unterschreitung der Grenzen wird ein Hysterese-Wert berücksichtigt.Die Hysterese deckt dabei den Bereich unterhalb von HI_LIM bzw. HI_HI_LIM und den Bereich oberhalb von LO_LIM bzw. LO_LO_LIM ab."),
				new UserLevelAttribute(1,2)
			};
		}
	}
}
