/*
 * Supplies the fourteen parameter entries of one menu instance as a new array on every GetList
 * call, in the fixed order written below. Each name ends in "_1", which is the only difference
 * from the instance 2 and 3 classes.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class HARTBurstMessage_Menu_Instance_1_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// There are fourteen slots, one per assignment. Changing the number of entries means
			// changing this size too, or the method throws or returns null entries.
			MenuListItem[] menuItems = new MenuListItem[14];
			menuItems[0] = new ParameterMenuListItem("HBM_BurstControl_1");
			menuItems[1] = new ParameterMenuListItem("HBM_BurstCommand_1");
			menuItems[2] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode1_1");
			menuItems[3] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode2_1");
			menuItems[4] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode3_1");
			menuItems[5] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode4_1");
			menuItems[6] = new ParameterMenuListItem("HBM_BurstMinPeriod_1");
			menuItems[7] = new ParameterMenuListItem("HBM_BurstMaxPeriod_1");
			menuItems[8] = new ParameterMenuListItem("HBM_BurstTriggerMode_1");
			menuItems[9] = new ParameterMenuListItem("HBM_BurstTriggerLevel_1");
			// Codes five to eight come after the trigger settings rather than after code four, so
			// an entry's array position does not follow the number in its name.
			menuItems[10] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode5_1");
			menuItems[11] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode6_1");
			menuItems[12] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode7_1");
			menuItems[13] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode8_1");
			return menuItems;
		}

		#endregion
	}
}
