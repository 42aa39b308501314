/*
 * Supplies the eleven device variables a user can pick: volume, mass and corrected volume flow,
 * flow velocity, two conductivities, two temperatures and three totalizer values. The nested
 * enumeration gives each variable a uint code. GetList pairs each code with a zero-based position
 * from 0 to 10 and a label from DeviceModelResources, and returns them in one EnumItemsList. The
 * list is rebuilt on every call, and the class holds no state.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// Implements IEDDEnumerationListProvider through its single method GetList and has no fields.
    /// </summary>
    public class DeviceVariables_ENUM16 : IEDDEnumerationListProvider
    {        
        /// <summary>
        /// Positions follow declaration order, but the codes range from 708 to 33436 with no
        /// pattern. The only way from a position to a code is through the list built by GetList.
        /// </summary>
        public enum DeviceVariables_ENUM16_List : uint
        {
            DeviceVariables_VolumeFlow = 33122,
            DeviceVariables_MassFlow = 32961,
            /// <summary>
            /// Although the member is named StdVolumeFlow, its label uses the key
            /// "CorrectedVolumeFlow" and the text "Corrected volume flow".
            /// </summary>
            DeviceVariables_StdVolumeFlow = 33093,
            DeviceVariables_FlowVelocity = 708,
            /// <summary>
            /// Conductivity (position 4) and corrected conductivity (position 5) have unrelated
            /// codes, 1132 and 1407, even though they are listed together.
            /// </summary>
            DeviceVariables_Conductivity = 1132,
            DeviceVariables_CorrectedConductivity = 1407,
            /// <summary>
            /// This reuses 33101, the same code as the temperature entry in
            /// DestinationDeviceVariableId_ENUM16, so the two lists agree on that code. The labels
            /// use different identifier strings, however.
            /// </summary>
            DeviceVariables_Temperature = 33101,
            /// <summary>
            /// The member ElectronicsTemperature is labelled with the key "ElectronicTemperature",
            /// which drops the s, and the text "Electronic temperature".
            /// </summary>
            DeviceVariables_ElectronicsTemperature = 1042,
            /// <summary>
            /// The totalizer codes descend while the totalizer numbers rise: Totalizer 1 is 33436,
            /// Totalizer 2 is 33435 and Totalizer 3 is 33434, at positions 8, 9 and 10.
            /// </summary>
            DeviceVariables_Totalizer1Val = 33436,
            DeviceVariables_Totalizer2Val = 33435,
            DeviceVariables_Totalizer3Val = 33434
        }

        /// <summary>
        /// Takes no arguments and reads no fields, so every call yields an equivalent eleven-entry
        /// list.
        /// </summary>
        public EnumItemsList GetList()
        {
            // Each entry takes its position, the code cast to uint and a LocalizedString. Example:
            // position 8 holds code 33436 with the key "TotalizerX_1" and the text "Totalizer 1".
            // Temperature is the only entry whose description is "-"; all others read "no
            // description available".
            EnumItemsList enumList = new EnumItemsList(
                new IEnumListItem[] 
                    { 
                        new EnumListItem(
                            0,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_VolumeFlow, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "VolumeFlow", 
                                "4c69f1cc-03ed-c3c4-cb0e-bcf7cda4911b", 
                                "Volume flow", 
                                "no description available")),
                        new EnumListItem(
                            1,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_MassFlow, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "MassFlow", 
                                "dacaf8f5-0edd-99c6-e812-96eecfad3db5", 
                                "Mass flow", 
                                "no description available")),
                        new EnumListItem(
                            2,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_StdVolumeFlow, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "CorrectedVolumeFlow", 
                                "21685e60-5a53-fe47-527b-f5323f26c20c", 
                                "Corrected volume flow", 
                                "no description available")),
                        new EnumListItem(
                            3,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_FlowVelocity, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "FlowVelocity", 
                                "4b4a555c-7a5b-b5d9-eefd-96eecfa69e17", 
                                "Flow velocity", 
                                "no description available")),
                        new EnumListItem(
                            4,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_Conductivity, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Conductivity", 
                                "40636664-746e-b5d9-eefd-93f1ce90c014", 
                                "Conductivity", 
                                "no description available")),
                        new EnumListItem(
                            5,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_CorrectedConductivity, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "CorrectedConductivity", 
                                "c3c6c3a7-e1be-76b3-4777-2b4a18053082", 
                                "Corrected conductivity", 
                                "no description available")),
                        new EnumListItem(
                            6,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_Temperature, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Temperature", 
                                "4c5f714d-0bf3-beca-d4f2-b5efd0a2b311", 
                                "Temperature", 
                                "-")),
                        new EnumListItem(
                            7,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_ElectronicsTemperature, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "ElectronicTemperature", 
                                "addbc9c7-abc8-8aae-a376-2d612f04fd81", 
                                "Electronic temperature", 
                                "no description available")),
                        new EnumListItem(
                            8,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_Totalizer1Val, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "TotalizerX_1", 
                                "326b5b73-5450-aebb-d60b-afd6cfb1ac23", 
                                "Totalizer 1", 
                                "no description available")),
                        new EnumListItem(
                            9,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_Totalizer2Val, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "TotalizerX_2", 
                                "326b5b73-5450-b0bb-d60b-afd6cfb1ac23", 
                                "Totalizer 2", 
                                "no description available")),
                        new EnumListItem(
                            10,
                            (uint)DeviceVariables_ENUM16_List.DeviceVariables_Totalizer3Val, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "TotalizerX_3", 
                                "326b5b73-5450-b2bb-d60b-afd6cfb1ac23", 
                                "Totalizer 3", 
                                "no description available"))
                    }
                );
            // The list is returned directly without caching, so edits to the entries show up on
            // the next call.
            return enumList;
        }
    }
}
