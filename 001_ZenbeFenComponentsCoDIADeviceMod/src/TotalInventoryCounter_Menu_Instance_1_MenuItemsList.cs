/*
 * Returns a new twelve-entry array of parameter menu items for one menu instance, with every name
 * ending in "_1". The instance 2 and 3 classes use the same names and order with only that suffix
 * changed.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class TotalInventoryCounter_Menu_Instance_1_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// Size 12 covers indices 0 to 11 exactly. It has to grow or shrink along with the
			// assignments below.
			MenuListItem[] menuItems = new MenuListItem[12];
			menuItems[0] = new ParameterMenuListItem("TIC_FailsafeMode_1");
			menuItems[1] = new ParameterMenuListItem("TIC_HiHiLimit_1");
			menuItems[2] = new ParameterMenuListItem("TIC_HiLimit_1");
			menuItems[3] = new ParameterMenuListItem("TIC_SumMode_1");
			menuItems[4] = new ParameterMenuListItem("TIC_LimitHysteresis_1");
			menuItems[5] = new ParameterMenuListItem("TIC_LoLimit_1");
			menuItems[6] = new ParameterMenuListItem("TIC_LoLoLimit_1");
			menuItems[7] = new ParameterMenuListItem("TIC_PresetQuantity_1");
			menuItems[8] = new ParameterMenuListItem("TIC_Control_1");
			menuItems[9] = new ParameterMenuListItem("TIC_InternalControl_1");
			menuItems[10] = new ParameterMenuListItem("TIC_Channel_1");
			menuItems[11] = new ParameterMenuListItem("TIC_TotUnit_1");
			return menuItems;
		}

		#endregion
	}
}
