/*
 * Returns a new nine-element array of parameter menu entries for one menu instance, each named by
 * a string ending in "_1", in the order assigned below.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class HARTInput_Menu_Instance_1_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// Size 9 matches indices 0 to 8. Adding an entry means enlarging the array, or the new
			// assignment throws IndexOutOfRangeException.
			MenuListItem[] menuItems = new MenuListItem[9];
			menuItems[0] = new ParameterMenuListItem("HI_CaptureMode_1");
			menuItems[1] = new ParameterMenuListItem("HI_SourceSlaveManufacturerID_1");
			menuItems[2] = new ParameterMenuListItem("HI_SourceSlaveDeviceType_1");
			menuItems[3] = new ParameterMenuListItem("HI_SourceSlaveDeviceID_1");
			menuItems[4] = new ParameterMenuListItem("HI_SourceCommandNumber_1");
			menuItems[5] = new ParameterMenuListItem("HI_SourceSlotNumber_1");
			menuItems[6] = new ParameterMenuListItem("HI_ShedTime_1");
			menuItems[7] = new ParameterMenuListItem("HI_FailsafeMode_1");
			menuItems[8] = new ParameterMenuListItem("HI_FailsafeValue_1");
			return menuItems;
		}

		#endregion
	}
}
