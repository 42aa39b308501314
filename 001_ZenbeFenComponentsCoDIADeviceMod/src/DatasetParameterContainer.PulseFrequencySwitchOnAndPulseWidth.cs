/*
 * Builds, for seven pulse, frequency and state output parameters, the array of decorator
 * attributes that describes each one. Each static method allocates and returns a new array on
 * every call, so a caller can keep or change one result without touching later ones. An array
 * holds HART communication settings, a default, a range, a display format, a unit, a validation
 * rule, dependency and refresh lists, dataset affinity, a label, a help text and user levels.
 * Links to other parameters are plain name strings plus one "$.Parameters" path, so they only
 * match parameters whose names are spelled exactly the same.
 */
using System;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Switch-on value for the state output. Unlike the other float parameters here, its
        /// default, range and unit use the Dynamic attribute types instead of the Constant ones.
        /// Its range runs from Single.MinValue to Single.MaxValue, so those bounds reject no finite
        /// float. Its dependency list is the longest here. Besides the mode, selector and locking
        /// parameters, it names the many SU_User factor and offset entries, the three TIC_TotUnit
        /// entries, and the flow, mass, temperature and conductivity entries.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_StateSwitchOnValue_1_Attrs()
        {
            // The format "6.4f" uses printf notation: field width 6 with four decimals, so 2.5 is
            // shown as "2.5000". It carries no DeviceReadableWritableAttribute, unlike
            // PFS_PulseOutValue_1 and PFS_StateOutValue_1.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)415),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_StateSwitchOnValue_1_1.html"),
                new DynamicFloatDefaultAttribute (0F),
                new DynamicRangeAttribute (Single.MinValue, Single.MaxValue),
                new ConstantEDDEditDisplayFormatAttribute("6.4f"),
                new ConstraintAttribute (typeof(FloatMinMaxRule), 0.00001F),
                new DynamicUnitAttribute("DeviceModelResources", "_unit", "5db0a1b7-ac8f-5b52-4885-667c757e2747", "unit", "UNIT"),
                new DependencyAttribute (typeof(PFS_StateSwitchOnValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","SU_Conductivity_1","SU_CorrVolumeFlow_1","PFS_LimitCheckSelector_1","SU_MassFlow_1","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1", "SU_UserCorrVolumeFactor_1", "SU_UserCorrVolumeFlowPerDayFact_1", "SU_UserCorrVolumeFlowPerDayOff_1", "SU_UserCorrVolumeFlowPerHourFact_1", "SU_UserCorrVolumeFlowPerHourOff_1", "SU_UserCorrVolumeFlowPerMinuteFact_1",  "SU_UserCorrVolumeFlowPerMinuteOff_1", "SU_UserCorrVolumeFlowPerSecondFact_1", "SU_UserCorrVolumeFlowPerSecondOff_1", "SU_UserCorrVolumeOffset_1", "SU_UserMassFactor_1", "SU_UserMassFlowPerDayFactor_1", "SU_UserMassFlowPerDayOffset_1", "SU_UserMassFlowPerHourFactor_1", "SU_UserMassFlowPerHourOffset_1", "SU_UserMassFlowPerMinuteFactor_1", "SU_UserMassFlowPerMinuteOffset_1", "SU_UserMassFlowPerSecondFactor_1", "SU_UserMassFlowPerSecondOffset_1", "SU_UserMassOffset_1", "SU_UserVolumeFactor_1", "SU_UserVolumeFlowPerDayFactor_1", "SU_UserVolumeFlowPerDayOffset_1", "SU_UserVolumeFlowPerHourFactor_1", "SU_UserVolumeFlowPerHourOffset_1", "SU_UserVolumeFlowPerMinuteFactor_1", "SU_UserVolumeFlowPerMinuteOffset_1", "SU_UserVolumeFlowPerSecondFactor_1", "SU_UserVolumeFlowPerSecondOffset_1", "SU_UserVolumeOffset_1", "SU_Temperature_1", "TIC_TotUnit_1", "TIC_TotUnit_2", "TIC_TotUnit_3", "SU_VolumeFlow_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "SwitchOnValue", "d3e70ded-fdc4-ae84-b8f8-dbd5633b6865", "Switch-on value", "Previous: EinschaltPunkt, Der Einschaltpunkt ist der (Grenz-)Wert für das Umschalten des Statusausgangs."),
                new ConstantHelpAttribute("DeviceModelResources", "SwitchOnValue_TT", "b302f403-bef3-74a7-dafe-dcb69cae4aad", "Enter measured value for the switch-on point", "Previous: EinschaltPunkt, Der Einschaltpunkt ist der (Grenz-)Wert für das Umschalten des Statusausgangs."),
                new UserLevelAttribute((int)UserLevelType.maintenance, (int)UserLevelType.expert),
            };
        }

        /// <summary>
        /// Pulse output value, set up like PFS_StateOutValue_1. It has a
        /// DeviceReadableWritableAttribute(true, false), a second argument of true to
        /// CommunicationConfigHARTAttribute, and a single-level UserLevelValidityAttribute. It has
        /// no default, no range and no dataset affinity.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_PulseOutValue_1_Attrs()
        {
            // The unit is the constant Hz entry, and "6.3f" keeps three decimals, so 50 prints as
            // "50.000". Its dependency list names only the active-instance path and
            // PFS_OperatingMode_1, far fewer than the parameters that carry a UserLevelAttribute.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute((short)403, true),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_PulseOutValue_1_1.html"),
                new ConstantEDDEditDisplayFormatAttribute("6.3f"),
                new ConstantUnitAttribute("DeviceModelResources", "Hertz_Hz", "62788ca2-957c-2716-6159-8d0316faf234", "Hz", "UNIT"),
                new ConstraintAttribute (typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute (typeof(PFS_PulseOutValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1"),
                new ConstantLabelAttribute("DeviceModelResources", "PulseOutput_1", "cffdeafd-0efa-6837-277f-3e817b7c6e5d", "Pulse output 1", "Previous: IstwertImpuls, Abhängig von der zugeordneten Messgröße aktuell berechneter Impulsausgang."),
                new UserLevelValidityAttribute((int)UserLevelType.maintenance),
            };
        }

        /// <summary>
        /// Switch-on delay in seconds, with a constant default of 0 and a constant range of 0 to
        /// 100, so the default sits on the lower bound. It gets the same FloatMinMaxRule
        /// constraint, with the same 0.00001F argument, as every float parameter here.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_StateSwitchOnDelay_1_Attrs()
        {
            // "6.1f" keeps one decimal in a six-character field, so 7.5 is shown as "   7.5". It
            // depends on the operating mode, the state mode and the locking state, the same set as
            // PFS_DirectionCheckSelector_1.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)414),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_StateSwitchOnDelay_1_1.html"),
                new ConstantFloatDefaultAttribute (0F),
                new ConstantRangeAttribute (0F, 100F),
                new ConstantEDDEditDisplayFormatAttribute("6.1f"),
                new ConstantUnitAttribute("DeviceModelResources", "Second_s", "57968e9e-6f85-0c4a-6e75-8b57485a6a36", "s", "UNIT"),
                new ConstraintAttribute (typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute (typeof(PFS_StateSwitchOnDelay_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "SwitchOnDelay", "d3e70ded-fdc4-ae60-c0f8-b3fd633b6865", "Switch-on delay", "Previous: EinschaltVerzoegerung, Die Einschaltverzögerung ist eine Zeitangabe in Sekunden, welche den Einschaltvorgang des Statusausgangs verzögert."),
                new ConstantHelpAttribute("DeviceModelResources", "SwitchOnDelay_TT", "b302f403-bef3-50af-dad6-05b69cae4aad", "Define delay for the switch-on of status output", "Previous: EinschaltVerzoegerung, Die Einschaltverzögerung ist eine Zeitangabe in Sekunden, welche den Einschaltvorgang des Statusausgangs verzögert."),
                new UserLevelAttribute((int)UserLevelType.maintenance, (int)UserLevelType.expert),
            };
        }

        /// <summary>
        /// Simulation value for the state output. It is an enumerated 16-bit parameter whose
        /// choices come from PFSStateOutput_ENUM16, and it is checked by EDDEnumValidationRule
        /// rather than a float rule. It shares both the enum type and the U16 default with
        /// PFS_StateOutValue_1. It also shares the "SwitchStatus_1" label key, though with a
        /// different GUID.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_StateSimulationValue_1_Attrs()
        {
            // Its dependencies use PFS_StateSimulationMode_1 where the switch-on parameters use
            // PFS_StateMode_1. That same mode parameter also appears at the end of the
            // RefreshParametersAttribute list, next to the frequency and pulse simulation modes
            // and values. Unlike the configuration parameters, it has no DatasetAffinityAttribute.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)411),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_StateSimulationValue_1_1.html"),
                new ConstantU16DefaultAttribute((UInt16)32988),
                new ConstantEDDEnumeratedListAttribute(typeof(PFSStateOutput_ENUM16)),
                new ConstraintAttribute (typeof(EDDEnumValidationRule)),
                new DependencyAttribute (typeof(PFS_StateSimulationValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_StateSimulationMode_1","STD_LockingState_1"),
                new RefreshParametersAttribute ("PFS_FrequencySimulationMode_1","PFS_FrequencySimulationValue_1","PFS_PulseSimulationMode_1","PFS_PulseSimulationValue_1","PFS_StateSimulationMode_1"),
                new ConstantLabelAttribute("DeviceModelResources", "SwitchStatus_1", "add511fc-03fd-a39a-d8d7-c6ececce9943", "Switch status 1", "Previous: WertSimulationSchaltpunkt, Der Parameter bestimmt den Wert, der bei aktiver Simulation auf dem Statusausgang ausgegeben wird."),
                new ConstantHelpAttribute("DeviceModelResources", "SwitchStatus_TT", "a1060408-f7e8-8ac7-b9e9-f3e0dbae7c87", "Select the status of the status output for the simulation", "Previous: WertSimulationSchaltpunkt, Der Parameter bestimmt den Wert, der bei aktiver Simulation auf dem Statusausgang ausgegeben wird."),
                new UserLevelAttribute((int)UserLevelType.maintenance, (int)UserLevelType.expert),
            };
        }

        /// <summary>
        /// Selector for flow direction checking. It is enumerated from
        /// DirectionCheckSelector_ENUM16 and validated by EDDEnumValidationRule. It is the only
        /// enumerated parameter here with a DatasetAffinityAttribute, and its U16 default differs
        /// from the one the two state parameters share.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_DirectionCheckSelector_1_Attrs()
        {
            // The label and help end with a short English description rather than the "Previous:"
            // text used by the other labels. The dependency list matches
            // PFS_StateSwitchOnDelay_1's exactly.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)419),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_DirectionCheckSelector_1_1.html"),
                new ConstantU16DefaultAttribute((UInt16)33122),
                new ConstantEDDEnumeratedListAttribute(typeof(DirectionCheckSelector_ENUM16)),
                new ConstraintAttribute (typeof(EDDEnumValidationRule)),
                new DependencyAttribute (typeof(PFS_DirectionCheckSelector_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_StateMode_1","STD_LockingState_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "AssignFlowDirectionCheck", "13196615-786d-e113-1d2f-26d4efb3df18", "Assign flow direction check", "PFS-State: Selector for mode direction check."),
                new ConstantHelpAttribute("DeviceModelResources", "AssignFlowDirectionCheck_TT", "e45b1c7d-6727-030c-1149-3b3815d1fcec", "Select process variable for flow direction monitoring", "PFS-State: Selector for mode direction check."),
                new UserLevelAttribute((int)UserLevelType.maintenance, (int)UserLevelType.expert),
            };
        }

        /// <summary>
        /// Output damping in seconds, with a constant default of 0 and a range of 0 to 999.9. It is
        /// the only float parameter with a RefreshParametersAttribute, which names the parameter
        /// itself followed by PFS_MapDampingFreqOutput_1. Its dependencies include
        /// PFS_FrequencyInputSelector_1 instead of the state mode.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_FrequencyDamping_1_Attrs()
        {
            // "6.2f" gives two decimals, so the upper bound 999.9 prints as "999.90". Like the
            // other configuration parameters, it pairs a maintenance and expert UserLevelAttribute
            // with dataset affinity 3.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)386),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_FrequencyDamping_1_1.html"),
                new ConstantFloatDefaultAttribute (0F),
                new ConstantRangeAttribute (0F, 999.9F),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstantUnitAttribute("DeviceModelResources", "Second_s", "519b6f97-8d87-3153-6966-415b870b092d", "s", "UNIT"),
                new ConstraintAttribute (typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute (typeof(PFS_FrequencyDamping_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_FrequencyInputSelector_1","PFS_OperatingMode_1","STD_LockingState_1"),
                new RefreshParametersAttribute ("PFS_FrequencyDamping_1","PFS_MapDampingFreqOutput_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "DampingOutputX", "c3e10cd2-dd09-b6b1-d9fb-9b3a674b7a91", "Damping output", "Previous. Zeitkonstante,Die Zeitkonstante gibt die Zeit an, nach der der Ausgang bei einem Sprung am Eingang 63,3 % von 100 % erreicht (PT1 Übertragungsfunktion)."),
                new ConstantHelpAttribute("DeviceModelResources", "DampingOutput_TT", "ad01d9e2-03fb-a1c8-ddc5-95af586c769d", "Set reaction time for output signal to fluctuations in the measured value", "Previous. Zeitkonstante,Die Zeitkonstante gibt die Zeit an, nach der der Ausgang bei einem Sprung am Eingang 63,3 % von 100 % erreicht (PT1 Übertragungsfunktion)."),
                new UserLevelAttribute((int)UserLevelType.maintenance, (int)UserLevelType.expert),
            };
        }

        /// <summary>
        /// Current state of the switch output, combining the setup of PFS_PulseOutValue_1 with the
        /// enum handling of PFS_StateSimulationValue_1. It uses
        /// DeviceReadableWritableAttribute(true, false), the extra true on the HART attribute, and
        /// the PFSStateOutput_ENUM16 list with EDDEnumValidationRule. Unlike PFS_PulseOutValue_1,
        /// it has a U16 default.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_StateOutValue_1_Attrs()
        {
            // It depends only on the active-instance path and PFS_OperatingMode_1. Its user level
            // uses UserLevelValidityAttribute with maintenance alone, not the two-level
            // UserLevelAttribute found on the configuration parameters.
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute((short)409, true),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_StateOutValue_1_1.html"),
                new ConstantU16DefaultAttribute((UInt16)32988),
                new ConstantEDDEnumeratedListAttribute(typeof(PFSStateOutput_ENUM16)),
                new ConstraintAttribute (typeof(EDDEnumValidationRule)),
                new DependencyAttribute (typeof(PFS_StateOutValue_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1"),
                new ConstantLabelAttribute("DeviceModelResources", "SwitchStatus_1", "adfddbfc-0f0f-9668-277f-44826d7e6c76", "Switch status 1", "Previous: IstzustandStatus, Aktueller Schaltzustand des Statusausgangs"),
                new UserLevelValidityAttribute((int)UserLevelType.maintenance),
            };
        }

        /// <summary>
        /// Pulse width in milliseconds, with a constant default of 100 inside a constant range of
        /// 0.05 to 2000. It is the only float parameter here whose default is not 0 and whose lower
        /// bound is above 0.
        /// </summary>
        static DataObjectDecoratorAttributeBase[] PFS_PulseWidth_1_Attrs()
        {
            // "6.2f" shows the lower bound 0.05 as "  0.05" in a six-character field. Its
            // dependency on PFS_PulseInputSelector_1 takes the place that
            // PFS_FrequencyInputSelector_1 has in the damping parameter.
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)407),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("PFS_PulseWidth_1_1.html"),
                new ConstantFloatDefaultAttribute (100F),
                new ConstantRangeAttribute (0.05F, 2000F),
                new ConstantEDDEditDisplayFormatAttribute("6.2f"),
                new ConstantUnitAttribute("DeviceModelResources", "milliSecond_ms", "52969395-5176-3558-0211-130316fafa28", "ms", "UNIT"),
                new ConstraintAttribute (typeof(FloatMinMaxRule), 0.00001F),
                new DependencyAttribute (typeof(PFS_PulseWidth_1_GlobalDep), "$.Parameters.PulseFrequencyState_ActInstance","PFS_OperatingMode_1","PFS_PulseInputSelector_1","STD_LockingState_1"),
                new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "PulseWidth", "b679988f-8c57-3128-6b8c-617166726d8a", "Pulse width", "Previous: Impulsbreite, Wird ein Impuls ausgegeben, gibt die Impulsbreite an, wie lange das Ausgangssignal auf '1' ausgegeben wird."),
                new ConstantHelpAttribute("DeviceModelResources", "PulseWidth_TT", "a4e1ea91-5176-185a-6e84-785a7f5f6f90", "Define time width of the output pulse", "Previous: Impulsbreite, Wird ein Impuls ausgegeben, gibt die Impulsbreite an, wie lange das Ausgangssignal auf '1' ausgegeben wird."),
                new UserLevelAttribute((int)UserLevelType.maintenance, (int)UserLevelType.expert),
            };
        }
    }
}
