/*
 * Supplies three choices for a destination device variable: temperature, density and a HART input.
 * GetList pairs positions 0 to 2 with the codes from the nested enumeration and a localized label
 * for each, and returns them as a new EnumItemsList on every call.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class DestinationDeviceVariableId_ENUM16 : IEDDEnumerationListProvider
    {        
        public enum DestinationDeviceVariableId_ENUM16_List : uint
        {
            /// <summary>
            /// Code 33101 is the same value DeviceVariables_ENUM16 uses for its temperature entry,
            /// though the two lists give it different identifier strings in their labels.
            /// </summary>
            DestinationDeviceVariableId_Temperature = 33101,
            DestinationDeviceVariableId_Density = 32850,
            /// <summary>
            /// Code 892 is labelled "HART input" under the key "HARTInputX"; the member name and
            /// the key share no wording, so searching for one will not find the other.
            /// </summary>
            DestinationDeviceVariableId_CatchDeviceVariable = 892
        }

        public EnumItemsList GetList()
        {
            // Only the temperature entry has "-" as its description; the other two use "no
            // description available".
            EnumItemsList enumList = new EnumItemsList(
                new IEnumListItem[] 
                    { 
                        new EnumListItem(
                            0,
                            (uint)DestinationDeviceVariableId_ENUM16_List.DestinationDeviceVariableId_Temperature, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Temperature", 
                                "59696959-752f-0144-2751-394749291767", 
                                "Temperature", 
                                "-")),
                        new EnumListItem(
                            1,
                            (uint)DestinationDeviceVariableId_ENUM16_List.DestinationDeviceVariableId_Density, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Density", 
                                "44385c62-8944-1050-b6db-c6e6d7b7a61a", 
                                "Density", 
                                "no description available")),
                        new EnumListItem(
                            2,
                            (uint)DestinationDeviceVariableId_ENUM16_List.DestinationDeviceVariableId_CatchDeviceVariable, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "HARTInputX", 
                                "afa6c8c9-e1b0-6640-183d-2f5227feb758", 
                                "HART input", 
                                "no description available"))
                    }
                );
            return enumList;
        }
    }
}
