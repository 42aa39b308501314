/*
 * Offers the two verification modes through GetList, pairing positions 0 and 1 with codes 1498 and
 * 1499 and with localized labels, while the nested enum repeats those codes under names.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class VerificationMode_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Each call builds new EnumListItem instances, so separate calls never hand out the
            // same item objects.
            EnumItemsList enumItemsList = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem(0, 1498u, new LocalizedString("DeviceModelResources", "InternalVerification", "415f6c68-6150-0d31-5963-2ee5d4bb9103", "Internal verification", "no description available", new object[0])),
                new EnumListItem(1, 1499u, new LocalizedString("DeviceModelResources", "ExternalVerification", "415f6c68-6150-0d2d-6363-2ee5d4bb8d0d", "External verification", "no description available", new object[0]))
            });
            return enumItemsList;
        }

        public enum VerificationMode_ENUM16_List : uint
        {
            /// <summary>
            /// Matches the code at list position 0, so editing either number alone breaks the
            /// match.
            /// </summary>
            VerificationMode_Internal = 1498u,
            VerificationMode_External = 1499u
        }
    }
}
