/*
 * Returns a new fourteen-entry array of parameter menu items for the third menu instance. The
 * names and order mirror the instance 1 and 2 classes, and only the "_3" suffix differs.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class HARTBurstMessage_Menu_Instance_3_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// Fourteen slots cover indices 0 to 13 exactly. Adding or removing a name means
			// resizing the array in step.
			MenuListItem[] menuItems = new MenuListItem[14];
			menuItems[0] = new ParameterMenuListItem("HBM_BurstControl_3");
			menuItems[1] = new ParameterMenuListItem("HBM_BurstCommand_3");
			menuItems[2] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode1_3");
			menuItems[3] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode2_3");
			menuItems[4] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode3_3");
			menuItems[5] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode4_3");
			menuItems[6] = new ParameterMenuListItem("HBM_BurstMinPeriod_3");
			menuItems[7] = new ParameterMenuListItem("HBM_BurstMaxPeriod_3");
			menuItems[8] = new ParameterMenuListItem("HBM_BurstTriggerMode_3");
			menuItems[9] = new ParameterMenuListItem("HBM_BurstTriggerLevel_3");
			// Codes five to eight sit at indices 10 to 13, not straight after code four, so array
			// position does not track the number in the name.
			menuItems[10] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode5_3");
			menuItems[11] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode6_3");
			menuItems[12] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode7_3");
			menuItems[13] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode8_3");
			return menuItems;
		}

		#endregion
	}
}
