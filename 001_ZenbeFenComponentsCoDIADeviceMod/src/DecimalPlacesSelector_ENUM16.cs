/*
 * Supplies the choices for a decimal-places setting as a fixed list of five entries, from no
 * decimals up to four. The nested enumeration gives each choice a uint code. GetList pairs each
 * code with a zero-based position and a localized label, then wraps the entries in one
 * EnumItemsList. Entries appear in the same order as the enumeration members, and the class keeps
 * no state between calls.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class DecimalPlacesSelector_ENUM16 : IEDDEnumerationListProvider
    {        
        /// <summary>
        /// The uint underlying type lets each member be cast straight to the code argument of
        /// EnumListItem. The codes here run consecutively from 33132 to 33136, one step per extra
        /// digit, while the positions run 0 to 4.
        /// </summary>
        public enum DecimalPlacesSelector_ENUM16_List : uint
        {
            DecimalPlacesSelector_X = 33132,
            DecimalPlacesSelector_X_X = 33133,
            DecimalPlacesSelector_X_XX = 33134,
            DecimalPlacesSelector_X_XXX = 33135,
            DecimalPlacesSelector_X_XXXX = 33136
        }

        /// <summary>
        /// Takes no arguments and reads no fields, so every call yields an equivalent five-entry
        /// list.
        /// </summary>
        public EnumItemsList GetList()
        {
            // Each call builds a new array and a new list. Each entry takes its position first and
            // its code second: for example, position 2 carries code 33134 and the label text
            // "x.xx". Every label here has "-" as its last argument.
            EnumItemsList enumList = new EnumItemsList(
                new IEnumListItem[] 
                    { 
                        new EnumListItem(
                            0,
                            (uint)DecimalPlacesSelector_ENUM16_List.DecimalPlacesSelector_X, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "x", 
                                "d601e7f4-e4f0-4467-78a5-3e746d4e3fa3", 
                                "x", 
                                "-")),
                        new EnumListItem(
                            1,
                            (uint)DecimalPlacesSelector_ENUM16_List.DecimalPlacesSelector_X_X, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "x_x", 
                                "d601e7f4-e4d0-a3df-d71e-3e746d4e3fa3", 
                                "x.x", 
                                "-")),
                        new EnumListItem(
                            2,
                            (uint)DecimalPlacesSelector_ENUM16_List.DecimalPlacesSelector_X_XX, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "x_xx", 
                                "d601e7f4-e4d0-9cc6-f005-b6ec6d4e3fa3", 
                                "x.xx", 
                                "-")),
                        new EnumListItem(
                            3,
                            (uint)DecimalPlacesSelector_ENUM16_List.DecimalPlacesSelector_X_XXX, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "x_xxx", 
                                "d601e7f4-e4d0-9cbf-d71e-9dece5c63fa3", 
                                "x.xxx", 
                                "-")),
                        new EnumListItem(
                            4,
                            (uint)DecimalPlacesSelector_ENUM16_List.DecimalPlacesSelector_X_XXXX, 
                            new LocalizedString(
                                "DeviceModelResources", 
                                "x_xxxx", 
                                "d601e7f4-e4d0-9cbf-d005-b6d3e5c6b71c", 
                                "x.xxxx", 
                                "-"))
                    }
                );
            // The list is returned directly without being cached, so edits to the entries above
            // show up on the next call.
            return enumList;
        }
    }
}
