/*
 * Supplies the six HistoROM backup actions as an EnumItemsList, pairing positions 0 to 5 with
 * numeric codes and localized labels. The codes are repeated in a nested uint enum for use by
 * name.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class HistoRomBackupAction_ENUM16
		: IEDDEnumerationListProvider
	{
		/// <summary>
		/// Returns a new list on each call; the position and the code of an entry are independent
		/// values.
		/// </summary>
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 32982, new LocalizedString("DeviceModelResources", "Cancel", "4defc70f-e3b1-b8d0-ed16-ba93c5cfac14", "Cancel", "-")),
				new EnumListItem(1, 33097, new LocalizedString("DeviceModelResources", "ExecuteBackup", "c6cc2e8d-7106-2211-4391-310a1607168d", "Execute backup", "-")),
				new EnumListItem(2, 33057, new LocalizedString("DeviceModelResources", "Restore", "4e343578-862f-1553-433e-22383a172e83", "Restore", "-")),
				new EnumListItem(3, 32838, new LocalizedString("DeviceModelResources", "Duplicate", "54602970-8c27-cc3e-6375-0b263543f218", "Duplicate", "-")),
				new EnumListItem(4, 265, new LocalizedString("DeviceModelResources", "Compare", "46efbc0f-10be-a5d9-e307-9ebfd1d1aa21", "Compare", "no description available")),
				new EnumListItem(5, 32848, new LocalizedString("DeviceModelResources", "ClearBackupData", "a3d88064-5220-1e2e-3553-30243c383337", "Clear backup data", "-")),
			}
			);
			return myEnumList;
		}

        /// <summary>
        /// Names differ from the list keys, so match by value. NoAction = 32982 is the Cancel
        /// entry, StoreDataToDisplay = 33097 is ExecuteBackup and RestoreDataFromDisplay = 33057 is
        /// Restore. CopyDataFromDisplay = 32838 is Duplicate, and DeleteDisplayData = 32848 is
        /// ClearBackupData.
        /// </summary>
        public enum HistoRomBackupAction_ENUM16_List : uint
        {
            HistoRomBackupAction_NoAction = 32982,  // 0x000080D6
            HistoRomBackupAction_StoreDataToDisplay = 33097,  // 0x00008149
            HistoRomBackupAction_RestoreDataFromDisplay = 33057,  // 0x00008121
            HistoRomBackupAction_CopyDataFromDisplay = 32838,  // 0x00008046
            HistoRomBackupAction_Compare = 265,  // 0x00000109
            HistoRomBackupAction_DeleteDisplayData = 32848,  // 0x00008050
        }
	}
}
