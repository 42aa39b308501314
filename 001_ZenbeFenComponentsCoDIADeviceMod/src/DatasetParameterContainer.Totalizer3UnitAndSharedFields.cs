/*
 * Declares part of a parameter container whose public fields are device data objects for a third
 * totalizer channel, plus shared unit-scaling, display, output-mapping and limit-switch values.
 * Static `_Attrs` methods each build the decorator array that configures one field: HART address,
 * default, range or enumeration list, validation rule, labels, help, user level, and dependency
 * and refresh declarations. Those declarations name other fields by their exact identifier
 * strings. TIC_TotUnit_3 is the hub: both limit fields depend on it, and its own attributes list
 * the value fields to refresh and a larger set for its offline-unit dependency. Renaming any field
 * means updating every string list that quotes it.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;

	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Lower limit whose attribute method pairs a dynamic unit with a dependency on
		/// TIC_TotUnit_3, STD_LockingState_1 and all six user scaling factors and offsets.
		/// </summary>
		public EDDFloatDataObject TIC_LoLimit_3;

		/// <summary>
		/// Enumerated totalizer mode; its refresh list names both TIC_MapSumMode_3 and itself, so
		/// the mapped mode is refreshed whenever this one is.
		/// </summary>
		public EDDEnumerated16DataObject TIC_SumMode_3;

		/// <summary>
		/// Control field whose refresh list names itself and TIC_Value_3, so a change here also
		/// refreshes the totalizer value.
		/// </summary>
		public EDDEnumerated16DataObject TIC_Control_3;

		/// <summary>
		/// Local companion of the totalizer unit that has no HART address, dependency, label or
		/// dataset affinity of its own; TIC_TotUnit_3's offline-unit dependency lists it first
		/// among the fields that dependency covers.
		/// </summary>
		public EDDEnumerated16DataObject TIC_TotUnit_3_Local;

		/// <summary>
		/// Totalizer unit that both limit fields shown here list as a dependency; its own
		/// attributes name sixteen value fields for refresh and twenty-nine fields for the
		/// offline-unit dependency.
		/// </summary>
		public EDDEnumerated16DataObject TIC_TotUnit_3;

		public EDDFloatDataObject TIC_LoLoLimit_3;

		public EDDEnumerated16DataObject TIC_MapSumMode_3;

		public EDDFloatDataObject TIC_PresetQuantity_3;

		/// <summary>
		/// Listed as a dependency by the mode, control and unit fields, but not by the two limit
		/// fields.
		/// </summary>
		public EDDEnumerated16DataObject TIC_Channel_3;

		public EDDFloatDataObject TIC_HiHiLimit_3;

		/// <summary>
		/// Named in the refresh lists of both TIC_Control_3 and TIC_TotUnit_3, so either change
		/// refreshes it.
		/// </summary>
		public EDDFloatDataObject TIC_Value_3;

		public EDDFloatDataObject TIC_HiLimit_3;

		public EDDFloatDataObject TIC_LimitHysteresis_3;

		/// <summary>
		/// The six user factor and offset fields appear in the dependency lists of both limit
		/// fields and in TIC_TotUnit_3's offline-unit list, but not in its refresh list.
		/// </summary>
		public EDDFloatDataObject SU_UserVolumeOffset_1;

		public EDDFloatDataObject SU_UserVolumeFactor_1;

		public EDDFloatDataObject SU_UserCorrVolumeOffset_1;

		public EDDFloatDataObject SU_UserCorrVolumeFactor_1;

		/// <summary>
		/// The three user text fields are dependencies of TIC_TotUnit_3 only; no other attribute
		/// method here names them.
		/// </summary>
		public EDDStringASCIIDataObject SU_UserVolumeText_1;

		public EDDStringASCIIDataObject SU_UserCorrVolumeText_1;

		public EDDFloatDataObject SU_UserMassOffset_1;

		public EDDFloatDataObject SU_UserMassFactor_1;

		public EDDStringASCIIDataObject SU_UserMassText_1;

		/// <summary>
		/// Named in every dependency declaration in this file that uses the global dependency
		/// types, making it an input to all the non-local fields shown.
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;

		public EDDFloatDataObject DISP_Value03_100Percent_1;

		/// <summary>
		/// The selector fields (display inputs, HART variable selectors and the limit-check
		/// selector) appear only in TIC_TotUnit_3's offline-unit list, while the matching value
		/// fields appear in both that list and its refresh list.
		/// </summary>
		public EDDEnumerated16DataObject DISP_InputSelector03_1;

		public EDDFloatDataObject DISP_Value03_0Percent_1;

		public EDDFloatDataObject DISP_Value01_0Percent_1;

		public EDDFloatDataObject DISP_Value01_100Percent_1;

		public EDDEnumerated16DataObject DISP_InputSelector01_1;

		public EDDFloatDataObject HO_QvValue_1;

		public EDDFloatDataObject HO_TvValue_1;

		public EDDEnumerated16DataObject HO_QVSelector_1;

		public EDDEnumerated16DataObject HO_SVSelector_1;

		public EDDEnumerated16DataObject HO_TVSelector_1;

		public EDDFloatDataObject HO_SvValue_1;

		/// <summary>
		/// Switch-on and switch-off values are refreshed when the totalizer unit changes, like the
		/// display and HART values.
		/// </summary>
		public EDDFloatDataObject PFS_StateSwitchOnValue_1;

		public EDDFloatDataObject PFS_StateSwitchOffValue_1;

		public EDDEnumerated16DataObject PFS_LimitCheckSelector_1;

		/// <summary>
		/// Returns a new array on each call, so callers never share one instance. The default of
		/// -1.4E+21 lies inside the declared range of -3.4E+38 to 3.4E+38, which spans nearly the
		/// full magnitude of a float. The value is edited with the "6.5f" format and checked by
		/// FloatMinMaxRule, which also receives 1E-05F.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_LoLimit_3_Attrs()
		{
			// The dependency entry passes a nested dependency type together with the names of its
			// inputs. Any rename of TIC_TotUnit_3, STD_LockingState_1 or the scaling fields must
			// be mirrored in this string array.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(495, 2),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(-1.4E+21F),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(-3.4E+38F, 3.4E+38F),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.5f"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05F),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "5c8b9f56-4033-11fd-2c4e-070b02c80334", "unit", "UNIT"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer.TIC_LoLimit_3_GlobalDep), new string[]
				{
					"STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"
				}),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.DatasetAffinity.DatasetParameter, ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer._String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "LoAlarm", "59745786-7995-1747-4792-5706eefe1128", "Lo alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Die Grenzwerte der Warnmeldung stellen die Parameter HI_LIM bzw. LO_LIM dar."),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(7, 6)
			};
		}

		/// <summary>
		/// Builds the hidden mode field's attributes: a HART address, a constant default of 33306,
		/// and TotalizerMode_ENUM16 as a constant enumeration list paired with the enumeration
		/// validation rule.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_SumMode_3_Attrs()
		{
			// Both the label and the help entry take a resource name, key, identifier and two
			// texts; the key and identifier differ between them, though the second text is the
			// same in both.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(492, 2),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("TIC_SumMode_3_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(33306),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.TotalizerMode_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer.TIC_SumMode_3_GlobalDep), new string[]
				{
					"TIC_Channel_3", "STD_LockingState_1"
				}),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(new string[]
				{
					"TIC_MapSumMode_3", "TIC_SumMode_3"
				}),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.DatasetAffinity.DatasetParameter, ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer._String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "TotalizerOperationMode", "bcd5cbef-f004-97ab-b6ee-6b7182328388", "Totalizer operation mode", "Previous: SummenZaehlerModus Die Auswahl der zu nutzenden Signalwerte für die eigentliche Summierungsfunktion wird über den Parameter Summenzählermodus definiert."),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "TotalizerOperatingMode_TT", "a1c0f6f4-f6dc-9ba5-d0ed-ccca3f756d96", "Select totalizer calculation mode", "Previous: SummenZaehlerModus Die Auswahl der zu nutzenden Signalwerte für die eigentliche Summierungsfunktion wird über den Parameter Summenzählermodus definiert."),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(7, 6)
			};
		}

		/// <summary>
		/// Mirrors the mode field's structure: hidden, a constant default of 33310,
		/// TotalizerControlMode_ENUM16 as the enumeration list, and the same two dependencies. The
		/// differences are its refresh targets and a single-argument user level of 1, where the
		/// other enumerated fields here use 7, 6.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_Control_3_Attrs()
		{
			// Lists itself in its own refresh list, the same pattern as TIC_SumMode_3.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(499, 2),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("TIC_Control_3_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(33310),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.TotalizerControlMode_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer.TIC_Control_3_GlobalDep), new string[]
				{
					"TIC_Channel_3", "STD_LockingState_1"
				}),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(new string[]
				{
					"TIC_Control_3", "TIC_Value_3"
				}),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.DatasetAffinity.DatasetParameter, ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer._String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ControlTotalizerX_3", "baeebcf8-c8f4-774f-588f-4d5a807e779a", "Control Totalizer 3", "Previous: SummenzaehlerSteuerung Die Summierfunktion lässt sich durch den Parameter Summenzähler_Steuerung steuern. Es besteht die Mög-lichkeit den Summenzähler zurückzusetzen, mit einem vordefinierten Wert zu initialisieren oder die eigentli-che Summierfunktion durchzuführen."),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "ControlTotalizer_TT", "bab100d4-e3dd-3f47-7170-61748b697f94", "Control totalizer value", "Previous: SummenzaehlerSteuerung Die Summierfunktion lässt sich durch den Parameter Summenzähler_Steuerung steuern. Es besteht die Mög-lichkeit den Summenzähler zurückzusetzen, mit einem vordefinierten Wert zu initialisieren oder die eigentli-che Summierfunktion durchzuführen."),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1)
			};
		}

		/// <summary>
		/// Holds only four attributes: an empty help link, the default of 1038 that TIC_TotUnit_3
		/// also uses, a dynamic enumeration list over TotalizerUnits_ENUM16, and enumeration
		/// validation. With no HART entry or dataset affinity, this field is configured like the
		/// unit field but without those device-facing settings.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_TotUnit_3_Local_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(1038),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDEnumeratedListAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.TotalizerUnits_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule))
			};
		}

		/// <summary>
		/// Carries two dependency entries. The global one reads TIC_Channel_3, the locking state
		/// and the three user unit texts. The offline-unit one is built with Placeholder.Ignored
		/// and names twenty-nine fields, starting with the local unit copy.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_TotUnit_3_Attrs()
		{
			// The refresh list has sixteen names and the offline list has twenty-nine. The extra
			// thirteen are the local unit, the six scaling factors and offsets, and the six
			// selectors. A new unit-dependent value field would need adding to both lists to be
			// handled like its neighbours.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(506, 2),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.NotVisibleAttribute(),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute("TIC_TotUnit_3_1.html"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantU16DefaultAttribute(1038),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDEnumeratedListAttribute(typeof(TotalizerUnits_ENUM16)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule)),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer.TIC_TotUnit_3_GlobalDep), new string[]
				{
					"TIC_Channel_3", "STD_LockingState_1", "SU_UserCorrVolumeText_1", "SU_UserMassText_1", "SU_UserVolumeText_1"
				}),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.RefreshParametersAttribute(new string[]
				{
					"TIC_LimitHysteresis_3", "TIC_Value_3", "DISP_Value03_100Percent_1", "TIC_HiLimit_3", "DISP_Value01_100Percent_1", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "HO_SvValue_1", "DISP_Value03_0Percent_1", "DISP_Value01_0Percent_1",
					"TIC_HiHiLimit_3", "TIC_PresetQuantity_3", "HO_TvValue_1", "PFS_StateSwitchOffValue_1", "TIC_LoLoLimit_3", "TIC_LoLimit_3"
				}),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer.TIC_TotUnit_3_OfflineUnitDep), Placeholder.Ignored, new string[]
				{
					"TIC_TotUnit_3_Local", "TIC_LimitHysteresis_3", "TIC_Value_3", "DISP_Value03_100Percent_1", "TIC_HiLimit_3", "HO_QvValue_1", "PFS_StateSwitchOnValue_1", "DISP_Value01_0Percent_1", "TIC_HiHiLimit_3", "HO_TvValue_1",
					"DISP_Value01_100Percent_1", "TIC_PresetQuantity_3", "HO_SvValue_1", "DISP_Value03_0Percent_1", "TIC_LoLoLimit_3", "PFS_StateSwitchOffValue_1", "TIC_LoLimit_3", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1",
					"SU_UserVolumeOffset_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "DISP_InputSelector03_1", "HO_QVSelector_1", "PFS_LimitCheckSelector_1", "DISP_InputSelector01_1", "HO_TVSelector_1", "HO_SVSelector_1"
				}),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.DatasetAffinity.DatasetParameter, ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer._String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UnitTotalizer", "cb745786-8294-3f4f-3a8f-666783548c8d", "Unit totalizer", "Summenzählereinheit"),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpAttribute("DeviceModelResources", "TotalizerUnit_TT", "9fa0e186-8f8f-2c41-6b8f-727d4d7276a7", "Select process variable totalizer unit", "Summenzählereinheit"),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(7, 6)
			};
		}

		/// <summary>
		/// Matches TIC_LoLimit_3_Attrs entry for entry, with the same default, range, format, rule
		/// and dependency list. It differs only in HART address 496 instead of 495, the unit and
		/// label identifiers, and a user level of 1, 2 instead of 7, 6.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TIC_LoLoLimit_3_Attrs()
		{
			// Shares its dependency inputs exactly with the lower limit, so a change to either
			// list that leaves the other as it is would make the two limits react to different
			// fields.
			return new DataObjectDecoratorAttributeBase[]
			{
				new global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes.CommunicationConfigHARTAttribute(496, 2),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantHelpLinkAttribute(""),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicFloatDefaultAttribute(-1.4E+21F),
				new global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes.DynamicRangeAttribute(-3.4E+38F, 3.4E+38F),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDEditDisplayFormatAttribute("6.5f"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.ConstraintAttribute(typeof(global::CoDIA.Extension.Frameworks.DataObjects.Rules.FloatMinMaxRule), 1E-05F),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.DynamicUnitAttribute("DeviceModelResources", "_unit", "4d97999f-9433-11fd-322d-27240c0a03f1", "unit", "UNIT"),
				new global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer.TIC_LoLoLimit_3_GlobalDep), new string[]
				{
					"STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeOffset_1", "TIC_TotUnit_3"
				}),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DatasetAffinityAttribute(global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.DatasetAffinity.DatasetParameter, ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.DatasetParameterContainer._String_UpDownloadDatasetParameter),
				new global::CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "LoLoAlarm", "527e9886-6085-224a-328f-2b7250775d28", "Lo Lo alarm", "Zur Überwachung von Grenzwerten werden die Parameter HI_HI_LIM, HI_LIM, LO_LO_LIM und LO_LIM angeboten. Der Wert von LO_LO_LIM repräsentiert dabei die untere Alarmgrenze. Der digitale Ausgang des Summenzähler wird aktiv falls HI_HI_LIM überschritten oder LO_LO_LIM unter-schritten ist."),
				new global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelAttribute(1, 2)
			};
		}
	}
}
