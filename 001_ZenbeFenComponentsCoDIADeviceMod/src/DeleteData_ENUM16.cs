/*
 * Supplies a two-choice list for a data-deletion command: cancel or clear. GetList returns a new
 * EnumItemsList on each call. Position 0 holds the cancel code and position 1 the clear code, and
 * both are labelled through the DeviceModelResources resource set.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class DeleteData_ENUM16 : IEDDEnumerationListProvider
    {        
        /// <summary>
        /// The two codes are not adjacent (32823 and 32846), so one cannot be derived from the
        /// other by an offset.
        /// </summary>
        public enum DeleteData_ENUM16_List : uint
        {
            DeleteData_Cancel = 32823,
            DeleteData_DeleteData = 32846
        }

        public EnumItemsList GetList()
        {
            // The member named DeleteData_DeleteData is paired with the key "ClearData" and the
            // text "Clear data", so the enum name and the resource key use different words.
            EnumItemsList enumList = new EnumItemsList(
                new IEnumListItem[] 
                    { 
                        new EnumListItem(
                            0,
                            (uint)DeleteData_ENUM16_List.DeleteData_Cancel, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "Cancel", 
                                "c404efd9-0380-4463-5693-597266553b7b", 
                                "Cancel", 
                                "no description available")),
                        new EnumListItem(
                            1,
                            (uint)DeleteData_ENUM16_List.DeleteData_DeleteData, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "ClearData", 
                                "d7f6ebb7-03e5-a5d5-9bf8-cbd5754e2099", 
                                "Clear data", 
                                "no description available"))
                    }
                );
            return enumList;
        }
    }
}
