/*
 * Builds the metadata for a group of local-display parameters, one static method per parameter,
 * each returning a fresh array of decorator attributes. The attributes cover the HART
 * communication setting, visibility, default, range or enumeration, validation rule, label and
 * help text, and user level. Most methods also list the parameters whose changes feed a
 * per-parameter GlobalDep type, and tag the parameter with dataset affinity 3 through the shared
 * _String_UpDownloadDatasetParameter field. The methods share no mutable state and can be called
 * in any order.
 */
using global::System;
using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
using global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using global::CoDIA.Extension.Frameworks.DataObjects.Rules;
using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Hidden parameter for the value shown at 100% of bar graph 1. The default is 0.025 and
		/// the range spans the whole float domain, so the range check itself rejects almost
		/// nothing. Its unit is dynamic and not fixed, because the value follows whatever input the
		/// bar graph shows. The dependency list names every quantity, user scaling factor and
		/// offset, and totalizer unit that input could resolve to, plus DISP_InputSelector01_1,
		/// which chooses among them.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_Value01_100Percent_1_Attrs()
		{
			// A new array is built on every call, so a caller that changes the result does not
			// affect later calls.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(259),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("DISP_Value01_100Percent_1_1.html"),
				new DynamicFloatDefaultAttribute(0.025f),
				new DynamicRangeAttribute(float.MinValue, float.MaxValue),
				new ConstantEDDEditDisplayFormatAttribute("6.4f"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
				new DynamicUnitAttribute("DeviceModelResources", "_unit", "5ea7bdb9-a58b-575d-4985-43366b3bf30f", "unit", "UNIT"),
				new DependencyAttribute(typeof(DISP_Value01_100Percent_1_GlobalDep), new string[]
				{
					"SU_Conductivity_1",
					"SU_CorrVolumeFlow_1",
					"DISP_InputSelector01_1",
					"SU_MassFlow_1",
					"MDI_ModuleAvailable_4",
					"STD_LockingState_1",
					"SU_UserCorrVolumeFactor_1",
					"SU_UserCorrVolumeFlowPerDayFact_1",
					"SU_UserCorrVolumeFlowPerDayOff_1",
					"SU_UserCorrVolumeFlowPerHourFact_1",
					"SU_UserCorrVolumeFlowPerHourOff_1",
					"SU_UserCorrVolumeFlowPerMinuteFact_1",
					"SU_UserCorrVolumeFlowPerMinuteOff_1",
					"SU_UserCorrVolumeFlowPerSecondFact_1",
					"SU_UserCorrVolumeFlowPerSecondOff_1",
					"SU_UserCorrVolumeOffset_1",
					"SU_UserMassFactor_1",
					"SU_UserMassFlowPerDayFactor_1",
					"SU_UserMassFlowPerDayOffset_1",
					"SU_UserMassFlowPerHourFactor_1",
					"SU_UserMassFlowPerHourOffset_1",
					"SU_UserMassFlowPerMinuteFactor_1",
					"SU_UserMassFlowPerMinuteOffset_1",
					"SU_UserMassFlowPerSecondFactor_1",
					"SU_UserMassFlowPerSecondOffset_1",
					"SU_UserMassOffset_1",
					"SU_UserVolumeFactor_1",
					"SU_UserVolumeFlowPerDayFactor_1",
					"SU_UserVolumeFlowPerDayOffset_1",
					"SU_UserVolumeFlowPerHourFactor_1",
					"SU_UserVolumeFlowPerHourOffset_1",
					"SU_UserVolumeFlowPerMinuteFactor_1",
					"SU_UserVolumeFlowPerMinuteOffset_1",
					"SU_UserVolumeFlowPerSecondFactor_1",
					"SU_UserVolumeFlowPerSecondOffset_1",
					"SU_UserVolumeOffset_1",
					"SU_Temperature_1",
					"TIC_TotUnit_1",
					"TIC_TotUnit_2",
					"TIC_TotUnit_3",
					"SU_VolumeFlow_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "100PercentBargraphValueX_1", "b6de0a0a-2f3e-defd-361a-a4bceac8bce4", "100% bargraph value 1", "no description available"),
				new ConstantHelpAttribute("DeviceModelResources", "100PercentBargraphValue_TT", "aafe1134-3824-f41a-1fc7-c3ded5aec990", "Enter 100% value for bar graph display", "no description available"),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// Read-only-style flag limited to the byte values 0 and 1 by both a constant range and
		/// U8MinMaxRule. It has an empty help link and no default or dataset affinity. It depends
		/// only on STD_LockingState_1, the locking parameter that every dependent parameter in this
		/// group lists.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_IsCloneAvailable_1_Attrs()
		{
			// Unlike most siblings it has no DatasetAffinityAttribute, so it is not tagged for the
			// up/download dataset group that the others join.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(255),
				new ConstantHelpLinkAttribute(""),
				new ConstantRangeAttribute((byte)0, (byte)1),
				new ConstraintAttribute(typeof(U8MinMaxRule)),
				new DependencyAttribute(typeof(DISP_IsCloneAvailable_1_GlobalDep), new string[]
				{
					"STD_LockingState_1"
				}),
				new ConstantLabelAttribute("DeviceModelResources", "IsCloneAvailable", "96e6d40c-f3d0-a89d-c1e9-c3a1b39d59a1", "Is clone available", "no description available"),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// Hidden, non-printable 16-bit enumerated parameter restricted to
		/// VisuFormatSelector_ENUM16 values through EDDEnumValidationRule. It uses a
		/// single-argument user level of 5, whereas the visible siblings use levels starting at 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_VisuFormat_1_Attrs()
		{
			// The constant default 32844 is an encoded enumeration value, so it must stay a member
			// of VisuFormatSelector_ENUM16 or the enum validation rule will reject the default.
			return new DataObjectDecoratorAttributeBase[]
			{
				new NotPrintableAttribute(),
				new CommunicationConfigHARTAttribute(233),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute(""),
				new ConstantU16DefaultAttribute(32844),
				new ConstantEDDEnumeratedListAttribute(typeof(VisuFormatSelector_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(DISP_VisuFormat_1_GlobalDep), new string[]
				{
					"MDI_ModuleAvailable_4",
					"STD_LockingState_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new UserLevelAttribute(5)
			};
		}

		/// <summary>
		/// Backlight switch stored as a 16-bit enable/disable enumeration. It is one of two
		/// parameters here that depend on DISP_IsBacklightAvailable_1 rather than only on locking
		/// state and module presence. This lets its GlobalDep react when the device reports whether
		/// a backlight exists.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_BackLight_1_Attrs()
		{
			// The default 32887 must stay a valid EnableDisable_ENUM16 entry for the same reason
			// as the other enum defaults.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(215),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("DISP_BackLight_1_1.html"),
				new ConstantU16DefaultAttribute(32887),
				new ConstantEDDEnumeratedListAttribute(typeof(EnableDisable_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(DISP_BackLight_1_GlobalDep), new string[]
				{
					"DISP_IsBacklightAvailable_1",
					"STD_LockingState_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "Backlight", "4e7c8c9b-8c57-251d-5774-68456d60777f", "Backlight", "illuminate the display from the back"),
				new ConstantHelpAttribute("DeviceModelResources", "Backlight_TT", "9cd5a291-516a-0d46-568b-4c616d696487", "Switch the local display backlight on and off", "illuminate the display from the back"),
				new UserLevelAttribute(1)
			};
		}

		/// <summary>
		/// Display contrast as a float percentage. Unlike the bar graph values it uses a constant
		/// range of 20 to 80 and a constant % unit, and its default of 50 sits inside that range.
		/// If the range is narrowed, the default must remain between the new bounds.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_Contrast_1_Attrs()
		{
			// The edit format "6.0f" shows no decimals, so a value such as 50.5 is shown without
			// its fraction even though the float type stores it.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(218),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("DISP_Contrast_1_1.html"),
				new ConstantFloatDefaultAttribute(50f),
				new ConstantRangeAttribute(20f, 80f),
				new ConstantEDDEditDisplayFormatAttribute("6.0f"),
				new ConstantUnitAttribute("DeviceModelResources", "Percent_%", "61968a67-7f30-cae4-f220-e006110a1620", "%", "UNIT"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
				new DependencyAttribute(typeof(DISP_Contrast_1_GlobalDep), new string[]
				{
					"MDI_ModuleAvailable_4",
					"STD_LockingState_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "ContrastDisplay", "b9f805e7-d785-094a-6485-6f3b85785c9a", "Contrast display", "no description available"),
				new ConstantHelpAttribute("DeviceModelResources", "ContrastDisplay_TT", "c4f9eedc-dea2-8e53-6792-4279854e7f93", "Adjust local display contrast setting to ambient conditions (e.g. lighting or reading angle)", "no description available"),
				new UserLevelAttribute(1)
			};
		}

		/// <summary>
		/// Fixed-input selector for the display, checked against DisplayedFixInputSelector_ENUM16.
		/// It has no label or help resource attributes, unlike the backlight and contrast entries.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_FixDisplayedInput_1_Attrs()
		{
			// The default 32989 must remain one of the values in DisplayedFixInputSelector_ENUM16.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(221),
				new ConstantHelpLinkAttribute(""),
				new ConstantU16DefaultAttribute(32989),
				new ConstantEDDEnumeratedListAttribute(typeof(DisplayedFixInputSelector_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(DISP_FixDisplayedInput_1_GlobalDep), new string[]
				{
					"STD_LockingState_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// Keylock is the only 8-bit enumeration here. Its default of 0 is paired with OffOn_ENUM8
		/// and ConstantU8DefaultAttribute, so changing it to a 16-bit enum would also need the U16
		/// default attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_Keylock_1_Attrs()
		{
			// The HART setting of 997 lies well outside the low-hundreds values used by the other
			// parameters in this group.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(997),
				new ConstantHelpLinkAttribute(""),
				new ConstantU8DefaultAttribute(0),
				new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM8)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new DependencyAttribute(typeof(DISP_Keylock_1_GlobalDep), new string[]
				{
					"STD_LockingState_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new UserLevelAttribute(1)
			};
		}

		/// <summary>
		/// Access code limited to 0 through 9999, at most four decimal digits, and enforced by
		/// U16MinMaxRule. It has no default attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_PrivateCode_1_Attrs()
		{
			// RefreshParametersAttribute names DISP_UserLevel_1, so that parameter is listed for
			// refresh whenever this code changes. Both names are plain strings, so a rename is not
			// caught by the compiler.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(235),
				new ConstantHelpLinkAttribute("DISP_PrivateCode_1_1.html"),
				new ConstantRangeAttribute((ushort)0, (ushort)9999),
				new ConstraintAttribute(typeof(U16MinMaxRule)),
				new DependencyAttribute(typeof(DISP_PrivateCode_1_GlobalDep), new string[]
				{
					"STD_LockingState_1"
				}),
				new RefreshParametersAttribute(new string[]
				{
					"DISP_UserLevel_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "DefineAccessCode", "bcddcc0a-05ce-9470-ba55-624d7e6d7f61", "Define access code", "Kundenspezifischer Verriegelungscode für die Vorortanzeige"),
				new ConstantHelpAttribute("DeviceModelResources", "DefineAccessCode_TT", "a9c1110a-c8d9-60a9-96d9-a8727a714696", "Define release code for write access to parameters", "Kundenspezifischer Verriegelungscode für die Vorortanzeige"),
				new UserLevelAttribute(1, 2)
			};
		}

		/// <summary>
		/// Availability flag read from the device as a NoYes_ENUM16 value. It has no
		/// DependencyAttribute or dataset affinity, yet DISP_BackLight_1 lists it as a dependency,
		/// so this is a source value other parameters react to.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_IsBacklightAvailable_1_Attrs()
		{
			// The default 33138 must remain a NoYes_ENUM16 member for EDDEnumValidationRule to
			// accept it.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(253),
				new ConstantHelpLinkAttribute(""),
				new ConstantU16DefaultAttribute(33138),
				new ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16)),
				new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				new ConstantLabelAttribute("DeviceModelResources", "IsBacklightAvailable", "ea4d3864-4461-6abc-c3e3-d0a9ec85e0e2", "Backlight", "Internal parameter, this parameter is used as indicator, if the Backlight is on or off"),
				new UserLevelAttribute(1, 5)
			};
		}

		/// <summary>
		/// Mirrors DISP_Value01_100Percent_1 for the 0% end of bar graph 3, with a default of 0.
		/// The dependency list is the same except that DISP_InputSelector03_1 replaces
		/// DISP_InputSelector01_1. When a quantity is added to one bar graph list, the other lists
		/// need the same entry.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] DISP_Value03_0Percent_1_Attrs()
		{
			// The dynamic unit here uses its own resource identifier but the same "_unit" key as
			// the 100% value, so both ends of a bar graph resolve their unit the same way.
			return new DataObjectDecoratorAttributeBase[]
			{
				new CommunicationConfigHARTAttribute(258),
				new NotVisibleAttribute(),
				new ConstantHelpLinkAttribute("DISP_Value03_0Percent_1_1.html"),
				new DynamicFloatDefaultAttribute(0f),
				new DynamicRangeAttribute(float.MinValue, float.MaxValue),
				new ConstantEDDEditDisplayFormatAttribute("6.4f"),
				new ConstraintAttribute(typeof(FloatMinMaxRule), 1E-05f),
				new DynamicUnitAttribute("DeviceModelResources", "_unit", "80a5b0a4-947c-145d-8d94-373e22e51444", "unit", "UNIT"),
				new DependencyAttribute(typeof(DISP_Value03_0Percent_1_GlobalDep), new string[]
				{
					"SU_Conductivity_1",
					"SU_CorrVolumeFlow_1",
					"DISP_InputSelector03_1",
					"SU_MassFlow_1",
					"MDI_ModuleAvailable_4",
					"STD_LockingState_1",
					"SU_UserCorrVolumeFactor_1",
					"SU_UserCorrVolumeFlowPerDayFact_1",
					"SU_UserCorrVolumeFlowPerDayOff_1",
					"SU_UserCorrVolumeFlowPerHourFact_1",
					"SU_UserCorrVolumeFlowPerHourOff_1",
					"SU_UserCorrVolumeFlowPerMinuteFact_1",
					"SU_UserCorrVolumeFlowPerMinuteOff_1",
					"SU_UserCorrVolumeFlowPerSecondFact_1",
					"SU_UserCorrVolumeFlowPerSecondOff_1",
					"SU_UserCorrVolumeOffset_1",
					"SU_UserMassFactor_1",
					"SU_UserMassFlowPerDayFactor_1",
					"SU_UserMassFlowPerDayOffset_1",
					"SU_UserMassFlowPerHourFactor_1",
					"SU_UserMassFlowPerHourOffset_1",
					"SU_UserMassFlowPerMinuteFactor_1",
					"SU_UserMassFlowPerMinuteOffset_1",
					"SU_UserMassFlowPerSecondFactor_1",
					"SU_UserMassFlowPerSecondOffset_1",
					"SU_UserMassOffset_1",
					"SU_UserVolumeFactor_1",
					"SU_UserVolumeFlowPerDayFactor_1",
					"SU_UserVolumeFlowPerDayOffset_1",
					"SU_UserVolumeFlowPerHourFactor_1",
					"SU_UserVolumeFlowPerHourOffset_1",
					"SU_UserVolumeFlowPerMinuteFactor_1",
					"SU_UserVolumeFlowPerMinuteOffset_1",
					"SU_UserVolumeFlowPerSecondFactor_1",
					"SU_UserVolumeFlowPerSecondOffset_1",
					"SU_UserVolumeOffset_1",
					"SU_Temperature_1",
					"TIC_TotUnit_1",
					"TIC_TotUnit_2",
					"TIC_TotUnit_3",
					"SU_VolumeFlow_1"
				}),
				new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				new ConstantLabelAttribute("DeviceModelResources", "0PercentBargraphValueX_3", "e6304c15-4b33-7a9f-cde6-e3ada5c99fd5", "0% bargraph value 3", "no description available"),
				new ConstantHelpAttribute("DeviceModelResources", "0PercentBargraphValue_TT", "fb412345-4ebf-8fbc-c807-b499d691bac0", "Enter 0% value for bar graph display", "no description available"),
				new UserLevelAttribute(1, 2)
			};
		}
	}
}
