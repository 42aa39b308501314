/*
 * Builds a new twelve-entry array of parameter menu items for the third menu instance. It uses the
 * same names and order as instances 1 and 2, each ending in "_3".
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class TotalInventoryCounter_Menu_Instance_3_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// The length must equal the number of assignments, here indices 0 to 11. Otherwise an
			// entry is left null or an assignment throws.
			MenuListItem[] menuItems = new MenuListItem[12];
			menuItems[0] = new ParameterMenuListItem("TIC_FailsafeMode_3");
			menuItems[1] = new ParameterMenuListItem("TIC_HiHiLimit_3");
			menuItems[2] = new ParameterMenuListItem("TIC_HiLimit_3");
			menuItems[3] = new ParameterMenuListItem("TIC_SumMode_3");
			menuItems[4] = new ParameterMenuListItem("TIC_LimitHysteresis_3");
			menuItems[5] = new ParameterMenuListItem("TIC_LoLimit_3");
			menuItems[6] = new ParameterMenuListItem("TIC_LoLoLimit_3");
			menuItems[7] = new ParameterMenuListItem("TIC_PresetQuantity_3");
			menuItems[8] = new ParameterMenuListItem("TIC_Control_3");
			menuItems[9] = new ParameterMenuListItem("TIC_InternalControl_3");
			menuItems[10] = new ParameterMenuListItem("TIC_Channel_3");
			menuItems[11] = new ParameterMenuListItem("TIC_TotUnit_3");
			return menuItems;
		}

		#endregion
	}
}
