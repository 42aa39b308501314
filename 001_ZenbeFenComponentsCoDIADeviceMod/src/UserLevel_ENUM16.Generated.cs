/*
 * Supplies the five user-level choices as an enumeration list. GetList builds an EnumItemsList
 * whose items pair a position, a numeric code and a localized label. The nested enum names the
 * same codes so that code elsewhere can compare a stored value against them. Only the repeated
 * numbers keep the list and the enum in step.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class UserLevel_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Each item's first argument is its zero-based position, 0 to 4, and its second is the
            // code that UserLevel_ENUM16_List also declares. For example, position 3 carries
            // 32807, which is UserLevel_Production.
            EnumItemsList enumItemsList = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem(0, 33014u, new LocalizedString("DeviceModelResources", "Operator", "bfddf119-fbec-b1c5-8397-5d7075695c90", "Operator", "-", new object[0])),
                new EnumListItem(1, 32959u, new LocalizedString("DeviceModelResources", "Maintenance", "d3d2ebf3-fbe1-b0c5-d90a-baf1c9cd4b9f", "Maintenance", "-", new object[0])),
                new EnumListItem(2, 33064u, new LocalizedString("DeviceModelResources", "Service", "d5df0310-fddd-4257-78a4-6178645f4984", "Service", "-", new object[0])),
                new EnumListItem(3, 32807u, new LocalizedString("DeviceModelResources", "Production", "deccdc19-0adc-b7b7-f90b-bef2646e53a0", "Production", "-", new object[0])),
                new EnumListItem(4, 32791u, new LocalizedString("DeviceModelResources", "Development", "dee1ebea-00ee-a7b4-e719-bde0dede5796", "Development", "-", new object[0]))
            });
            return enumItemsList;
        }

        public enum UserLevel_ENUM16_List : uint
        {
            UserLevel_Operator = 33014u,
            UserLevel_Maintenance = 32959u,
            UserLevel_Service = 33064u,
            UserLevel_Production = 32807u,
            UserLevel_Development = 32791u
        }
    }
}
