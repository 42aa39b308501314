/*
 * Provides the two display-format choices, decimal and ft-in-1/16'', as an EnumItemsList, along
 * with an enum that names the same codes.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class VisuFormatSelector_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Position 0 maps to code 32844 and position 1 to code 32769, so the order of the
            // items runs opposite to the order of their codes.
            EnumItemsList enumItemsList = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem(0, 32844u, new LocalizedString("DeviceModelResources", "Decimal", "b7ccf90c-10ce-c3b6-bc04-b3dbe2cbbe9e", "Decimal", "-", new object[0])),
                new EnumListItem(1, 32769u, new LocalizedString("DeviceModelResources", "FtIn1_16_inch", "d5fc2742-703a-2eba-e0fd-96e6bed883fd", "ft-in-1/16''", "-", new object[0]))
            });
            return enumItemsList;
        }

        public enum VisuFormatSelector_ENUM16_List : uint
        {
            VisuFormatSelector_Decimal = 32844u,
            /// <summary>
            /// Holds the code found at list position 1, even though it is the smaller of the two
            /// numbers.
            /// </summary>
            VisuFormatSelector_1_16_inch = 32769u
        }
    }
}
