/*
 * Supplies a fixed three-item enumeration for a device model. The nested enum holds each item's
 * numeric value, and GetList builds matching list items that pair a position with that same value
 * and a localized label from the "DeviceModelResources" set.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using System;
    using global::CoDIA.Extension.EDDDataTypes.List;
    using global::CoDIA.Extension.EDDDataTypes.ListItem;
    using global::CoDIA.Infrastructure.Localization;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    
    #region Data Classes
    #region ENUMs

    /// <summary>
    /// Provides the enumerations for data type: YesNoNotDone_ENUM16
    /// </summary>
    public class YesNoNotDone_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Item classes of YesNoNotDone_ENUM16
        /// </summary>
        public enum YesNoNotDone_ENUM16_List : System.UInt32
        {
            
            /// <summary>
            /// Each value here is repeated literally as the second argument of an EnumListItem in
            /// GetList, so changing one without the other breaks the match.
            /// </summary>
            YesNoNotDone_No = 32979,
            
            YesNoNotDone_Yes = 33138,
            
            /// <summary>
            /// The label for this item uses the key "CheckNotDone", not the member's name.
            /// </summary>
            YesNoNotDone_NotDone = 33161,
        }

        /// <summary>
        /// Processes the enumeration for YesNoNotDone_ENUM16.
        /// </summary>
        public EnumItemsList GetList()
        {
            // Each call builds a new list, with positions 0, 1 and 2 in the order No, Yes, Not
            // done.
            EnumItemsList yesNoNotDone_ENUM16 = new EnumItemsList
                (new IEnumListItem[]
                {
                    new EnumListItem(0, 32979, new LocalizedString("DeviceModelResources", "No", "4c90759f-a950-5272-7891-397e604c4b3f", "No", "-")),
                    new EnumListItem(1, 33138, new LocalizedString("DeviceModelResources", "Yes", "bf90759f-a950-5272-7891-4474745d35a4", "Yes", "-")),
                    new EnumListItem(2, 33161, new LocalizedString("DeviceModelResources", "CheckNotDone", "b1efb808-0fb3-bdc0-e706-7dede3a74bad", "Check not done", "no description available"))
                });

            //generate list
            return yesNoNotDone_ENUM16;
        }
    }
#endregion
#endregion
}
