/*
 * Supplies four named bits for a 32-bit flags value: three external verification outputs and an
 * external reference. GetList returns a new BitEnumItemsList on each call. Each item pairs a list
 * position from 0 to 3 with the single-bit value of a nested-enum member and a LocalizedString.
 * Unlike the plain choice lists here, this class implements IEDDBitEnumerationListProvider and
 * builds BitEnumListItem entries.
 */
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

    public class ExternVerificationFlags_BIT_ENUM32
        : IEDDBitEnumerationListProvider
    {
        public BitEnumItemsList GetList()
        {
            BitEnumItemsList eDDEnumerationItems
                = new BitEnumItemsList(
                    new IBitEnumListItem[] {
                new BitEnumListItem(0, (uint)ExternVerificationFlags_BIT_ENUM32_List.ExternVerificationFlags_ExternVerificationIO1,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString(typeof(ExternVerificationFlags_BIT_ENUM32).Namespace + ".DeviceModelResources", "ExternalVerificationOutputX_1","1d2e3b3a-3dfd-fbbf-9a9c-7b93b1af9aae")),
                new BitEnumListItem(1, (uint)ExternVerificationFlags_BIT_ENUM32_List.ExternVerificationFlags_ExternVerificationIO2,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString(typeof(ExternVerificationFlags_BIT_ENUM32).Namespace + ".DeviceModelResources", "ExternalVerificationOutputX_2","1d2e3b3a-3dfd-fbc0-9a9d-7b93b1af9aae")),
                new BitEnumListItem(2, (uint)ExternVerificationFlags_BIT_ENUM32_List.ExternVerificationFlags_ExternVerificationIO3,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString(typeof(ExternVerificationFlags_BIT_ENUM32).Namespace + ".DeviceModelResources", "ExternalVerificationOutputX_3","1d2e3b3a-3dfd-fbc1-9a9e-7b93b1af9aae")),
                new BitEnumListItem(3, (uint)ExternVerificationFlags_BIT_ENUM32_List.ExternVerificationFlags_ExternalReference,
                    new global::CoDIA.Infrastructure.Localization.LocalizedString(typeof(ExternVerificationFlags_BIT_ENUM32).Namespace + ".DeviceModelResources", "ExternalVerificationReference","00482f34-c68c-8598-c3eb-8ea9aa7394b5"))
                    }
            );

            return eDDEnumerationItems;
        }

        /// <summary>
        /// Each member is a distinct single bit: bits 0, 1, 2 and 4. They can therefore be
        /// OR-combined without overlap, for example IO1 | IO3 = 1 | 4 = 5. Bit 3 (value 8) has no
        /// member, so the list position differs from the bit number for ExternalReference: position
        /// 3 but bit 4.
        /// </summary>
        public enum ExternVerificationFlags_BIT_ENUM32_List
            : uint
        {
                    ExternVerificationFlags_ExternVerificationIO1 = 1,
                    ExternVerificationFlags_ExternVerificationIO2 = 2,
                    ExternVerificationFlags_ExternVerificationIO3 = 4,
                    ExternVerificationFlags_ExternalReference = 16
        }
    }
}
