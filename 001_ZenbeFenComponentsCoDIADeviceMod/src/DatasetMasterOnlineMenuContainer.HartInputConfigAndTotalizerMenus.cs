/*
 * Builds the decorator attribute arrays for a group of online device menus, one static method per
 * menu, each returning a newly allocated array of framework attributes that describe that menu.
 * Every array keeps the same order: the menu constraint marker first, then style and read access,
 * the item list type, a resource-backed label and, last, a user level check. Extra attributes are
 * slotted into that order, so their presence shifts the later indices. Most menus declare a
 * constant item list; the two that declare a dynamic list add a dependency on one parameter path
 * right after it. The methods share no state and can be called in any order.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetMasterOnlineMenuContainer : HARTOnlineDeviceModelBase
    {
        /// <summary>
        /// Attributes for the input configuration menu: named-object collection style, read access,
        /// constant item list and level 1 in the user level check. The array length of 6 must equal
        /// the number of assignments below; adding an attribute without enlarging the array throws
        /// IndexOutOfRangeException at the new index, and enlarging it without filling the slot
        /// leaves a null entry in the returned array.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HARTInputConfiguration_1209813798_1187103560_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTInputConfiguration_1209813798_1187103560_1_MenuItemsList));
            // The label arguments are, in order, a resource set name, a resource key, an
            // identifier string, an English text and a description. Each label in this file has
            // its own identifier string, so a copied method needs a new one rather than a
            // duplicate.
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "Configuration", "1c2efe38-4130-fa0f-a7b3-a0a0baa4d907", "Configuration", "no description available");
            // Always the last slot in these arrays. Across the file only the first argument varies
            // (1, 2 or 4), while the second is always the same static field.
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Same six-slot layout as the configuration menu; apart from the item list type and label,
        /// only the style differs, RecordClustered instead of a named-object collection.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RecordClustered);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ElectrodeCleaningCircuitryExpert_1228690962_2069389091_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "857c757c-d8ae-72ae-b4ac-686e72f3f44b", "Electrode cleaning circuit", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Input menu attributes, identical in shape to the configuration menu: collection style,
        /// read access, constant list, level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HARTInputInput_1231377116_1187103560_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTInputInput_1231377116_1187103560_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "InputX", "b9b7b9e7-0c16-d8d7-8542-182013f63873", "Input", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// One of two menus here whose item list is declared dynamic, so the array needs 7 slots:
        /// the dynamic list at index 3 is followed by a dependency at index 4, which pushes the
        /// label to 5 and the user level check to 6. This menu also uses 2 in its user level check
        /// rather than 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_Heartbeat_1278170632_862378087_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[7];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            // Both bool arrays have length 3 and start with every entry false, since C#
            // zero-initializes new bool arrays; nothing in this method sets any entry to true.
            result[3] = new DynamicEDDMenuValueListAttribute(typeof(Online_Heartbeat_1278170632_862378087_1_MenuItemsList), new bool[3], new bool[3]);
            // The dependency pairs a type with a single parameter path given as a string literal.
            // The compiler does not check that text, so renaming the parameter means updating this
            // string by hand.
            result[4] = new DependencyAttribute(typeof(Online_Heartbeat_1278170632_862378087_1_MenuItemsList_GlobalDep), new string[1] { "Parameters.STD_SWOptionActiveOverview_1" });
            result[5] = new ConstantLabelAttribute("DeviceModelResources", "Heartbeat", "e1fbd2cd-c4d6-223b-3441-3c2f5f3a5e94", "Heartbeat", "no description available");
            result[6] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Additional settings menu: RecordClustered style, constant list, level 1, same six-slot
        /// order as the other constant-list menus.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_AdditionalPFSPageExpert_1289188113_1292735780_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RecordClustered);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_AdditionalPFSPageExpert_1289188113_1292735780_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "AdditionalSettings", "500f1f28-0727-c500-0f1c-e141102fd61b", "Additional settings", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Attributes for the menu labelled as pulse/frequency/switch output 1, in the named-object
        /// collection style with a constant list and level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_PulseFreqStatOutExpert_1292735780_1527585532_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_PulseFreqStatOutExpert_1292735780_1527585532_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "60a06cc2-ada1-1312-1de3-632d50252d54", "Pulse/frequency/switch output 1", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Totalizer page menu. It uses RecordClustered style, while the three numbered totalizer
        /// menus further down use the named-object collection style.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalizerPage_1307359205_1656662337_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RecordClustered);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalizerPage_1307359205_1656662337_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "aae4b501-09f6-ba9e-acb7-b699251c337b", "Totalizer", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Output values menu: collection style, read access, constant item list, level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_OutputValuesExpert_1330342154_470353988_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_OutputValuesExpert_1330342154_470353988_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "OutputValue", "0ab2bfcd-d8d4-b6e9-d5fa-fdde888ba7cc", "Output values", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Communication menu, built exactly like the output values menu apart from its list type
        /// and label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_Communication_1342548974_2144664700_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Communication_1342548974_2144664700_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "Communication", "a1d3c809-0a0c-c3a4-96a3-a3ae9a96aa67", "Communication", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// The only method here that adds NotPrintableAttribute. Placing it at index 1 shifts
        /// style, access, list, label and user level check one slot later than in the six-slot
        /// methods, which is why the array holds 7. Its user level check uses 4, the highest value
        /// in this file.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_AmpSettingsPage_1366316138_96644608_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[7];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new NotPrintableAttribute();
            result[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RecordClustered);
            result[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_AmpSettingsPage_1366316138_96644608_1_MenuItemsList));
            result[5] = new ConstantLabelAttribute("DeviceModelResources", "Settings", "afe0cb09-f106-bfd7-c2b6-423d15174172", "Settings", "no description available");
            // With the extra attribute at index 1, the user level check lands at index 6 here
            // instead of 5.
            result[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Main electronic temperature menu with a constant list and level 1, unlike the medium
        /// temperature menu below, which builds a dynamic list.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MainElectronicTemperature_1377815273_882679735_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MainElectronicTemperature_1377815273_882679735_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "MainElectronicTemperature", "c493c3b2-a9a5-fafe-0924-07ee33de4977", "Main electronic temperature", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Monitoring results menu: RecordClustered style and a constant list, with the same level
        /// 2 as the heartbeat menu, in the usual six-slot order.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_HeartbeatMonitoringResultExpert_1391426156_119562683_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.RecordClustered);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatMonitoringResultExpert_1391426156_119562683_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "MonitoringStatus", "88a47665-7b6d-3f5c-3d1e-0d07eee01340", "Monitoring results", "no description available");
            result[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// First of three totalizer menus that differ only in their numeric suffix (_1, _2, _3),
        /// item list type, resource key, label text and identifier string; style, access and user
        /// level check are the same in all three.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterExpert_1403155563_882533553_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterExpert_1403155563_882533553_1_MenuItemsList));
            // The resource keys TotalizerX_1, TotalizerX_2 and TotalizerX_3 follow the suffix of
            // each method, so a fourth copy would need its own key, identifier and list type to
            // stay distinct.
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "64525385-6555-06eb-f825-e0b4898f8409", "Totalizer 1", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Second totalizer menu, same attributes as the first except for suffix 2 in the list
        /// type, key, label text and identifier.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterExpert_1403155563_882533553_2_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterExpert_1403155563_882533553_2_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "64525385-6555-06eb-f825-e1b4898f8409", "Totalizer 2", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Third totalizer menu, following the same pattern with suffix 3.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterExpert_1403155563_882533553_3_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterExpert_1403155563_882533553_3_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "64525385-6555-06eb-f825-e2b4898f8409", "Totalizer 3", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Process variables menu: collection style, read access, constant list, level 1.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_ProcessValuesExpert_1404910661_470353988_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[6];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            result[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ProcessValuesExpert_1404910661_470353988_1_MenuItemsList));
            result[4] = new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "0a131241-3741-07cc-deed-e6dfc38a97d2", "Process variables", "no description available");
            result[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }

        /// <summary>
        /// Second menu with a dynamic item list, so it uses the same seven-slot order as the
        /// heartbeat menu: dynamic list at 3, dependency at 4, label at 5, user level check at 6.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] Online_MediumTemperature_1410721913_882679735_1_Attrs()
        {
            DataObjectDecoratorAttributeBase[] result = new DataObjectDecoratorAttributeBase[7];
            result[0] = new EDDMenuConstraintAttribute();
            result[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.CollectionWithNamedObjects);
            result[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
            // Here the two bool arrays have length 1, compared with 3 in the heartbeat menu; they
            // also start all false and are not changed in this method.
            result[3] = new DynamicEDDMenuValueListAttribute(typeof(Online_MediumTemperature_1410721913_882679735_1_MenuItemsList), new bool[1], new bool[1]);
            // Declares a dependency on a single parameter path, passed as a string literal next to
            // the dependency type; the path is not checked at compile time, so it must be kept in
            // step with the parameter's name by hand.
            result[4] = new DependencyAttribute(typeof(Online_MediumTemperature_1410721913_882679735_1_MenuItemsList_GlobalDep), new string[1] { "Parameters.MID_TemperatureSensorType_1" });
            result[5] = new ConstantLabelAttribute("DeviceModelResources", "Temperature", "acb7b4ca-fee5-c8e6-dee0-d594a39aacbe", "Temperature", "no description available");
            result[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
            return result;
        }
    }
}
