/*
 * Returns a new fourteen-entry array of parameter menu items for the second menu instance. It
 * keeps the same names and order as the instance 1 and 3 classes and changes only the suffix, here
 * "_2".
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class HARTBurstMessage_Menu_Instance_2_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// This size must stay equal to the number of assignments below. An extra one overruns
			// the array, and a missing one leaves a null entry.
			MenuListItem[] menuItems = new MenuListItem[14];
			menuItems[0] = new ParameterMenuListItem("HBM_BurstControl_2");
			menuItems[1] = new ParameterMenuListItem("HBM_BurstCommand_2");
			menuItems[2] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode1_2");
			menuItems[3] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode2_2");
			menuItems[4] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode3_2");
			menuItems[5] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode4_2");
			menuItems[6] = new ParameterMenuListItem("HBM_BurstMinPeriod_2");
			menuItems[7] = new ParameterMenuListItem("HBM_BurstMaxPeriod_2");
			menuItems[8] = new ParameterMenuListItem("HBM_BurstTriggerMode_2");
			menuItems[9] = new ParameterMenuListItem("HBM_BurstTriggerLevel_2");
			// The second block of variable codes, five to eight, fills indices 10 to 13 after the
			// trigger entries. Position in the array is therefore not the code number.
			menuItems[10] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode5_2");
			menuItems[11] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode6_2");
			menuItems[12] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode7_2");
			menuItems[13] = new ParameterMenuListItem("HBM_BurstDeviceVariableCode8_2");
			return menuItems;
		}

		#endregion
	}
}
