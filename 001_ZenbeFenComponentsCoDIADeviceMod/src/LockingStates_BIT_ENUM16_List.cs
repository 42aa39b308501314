/*
 * Lists the lock states the device can report as bits of a 16-bit value. Hardware locked is 256
 * (bit 8) and Temporarily locked is 512 (bit 9), so a value of 768 reports both, and bits other
 * than 8 and 9 match no item.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// This enumeration defines the types of locking that can be applied to the device.
    /// </summary>
    public class LockingStates_BIT_ENUM16 : IEDDBitEnumerationListProvider
    {
        public BitEnumItemsList GetList()
        {
            BitEnumItemsList list = new BitEnumItemsList(new IBitEnumListItem[]
            {
                new BitEnumListItem( 0, 256, new LocalizedString("DeviceModelResources", "HardwareLocked", "3d624753-5b4f-1542-dc05-92b8d4c7c108", "Hardware locked", "no description available")),
                new BitEnumListItem( 1, 512, new LocalizedString("DeviceModelResources", "TemporarilyLocked", "2c6f6450-7130-1f41-486a-03c7ddc7c919", "Temporarily locked", "no description available")),
            });
            
            return list;
        }

        /// <summary>
        /// The Temporarily locked item and LockingStates_SoftwareLocked share 512; match them by
        /// value, because the names differ.
        /// </summary>
        public enum LockingStates_BIT_ENUM16_List : uint
        {
            LockingStates_HardwareLocked = 256,
            LockingStates_SoftwareLocked = 512,
        }
    }
}
