/*
 * Lists the four verification outcomes. GetList returns an EnumItemsList of position, code and
 * localized label, and the nested enum names the same four codes for comparisons in code. The
 * codes are not in ascending order, so a position and a code must not be used in place of each
 * other.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class VerificationResult_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Position 1 carries 32996, whose description text says the DTM verification uses it
            // but the device does not. Position 2 carries 809, which is declared as
            // VerificationResult_Pass.
            EnumItemsList enumItemsList = new EnumItemsList(new IEnumListItem[]
            {
                new EnumListItem(0, 275u, new LocalizedString("DeviceModelResources", "VerificFailed", "37555f64-fbe4-abc9-e6f6-b9e8dfca96fe", "Failed", "no description available", new object[0])),
                new EnumListItem(1, 32996u, new LocalizedString("DeviceModelResources", "NotUsed", "b5f605e8-0ae5-b0d2-cff3-c4d7e9ccb49d", "Not used", "Used by the DTM verification  but not by the device", new object[0])),
                new EnumListItem(2, 809u, new LocalizedString("DeviceModelResources", "Passed", "b7e80407-f5d0-ade6-f4e9-b4827667509d", "Passed", "no description available", new object[0])),
                new EnumListItem(3, 33161u, new LocalizedString("DeviceModelResources", "CheckNotDone", "f966733d-06ee-b1d2-c4ec-b5e5e1b5bf12", "Check not done", "no description available", new object[0]))
            });
            return enumItemsList;
        }

        public enum VerificationResult_ENUM16_List : uint
        {
            VerificationResult_failed = 275u,
            VerificationResult_NotUsed = 32996u,
            VerificationResult_Pass = 809u,
            VerificationResult_NotDone = 33161u
        }
    }
}
