/*
 * Builds a new twelve-entry array of parameter menu items for the second menu instance. The names
 * match the instance 1 and 3 classes in order and differ only by the "_2" suffix.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class TotalInventoryCounter_Menu_Instance_2_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// Twelve slots for twelve assignments. Changing one without the other either overruns
			// the array or leaves a null entry.
			MenuListItem[] menuItems = new MenuListItem[12];
			menuItems[0] = new ParameterMenuListItem("TIC_FailsafeMode_2");
			menuItems[1] = new ParameterMenuListItem("TIC_HiHiLimit_2");
			menuItems[2] = new ParameterMenuListItem("TIC_HiLimit_2");
			menuItems[3] = new ParameterMenuListItem("TIC_SumMode_2");
			menuItems[4] = new ParameterMenuListItem("TIC_LimitHysteresis_2");
			menuItems[5] = new ParameterMenuListItem("TIC_LoLimit_2");
			menuItems[6] = new ParameterMenuListItem("TIC_LoLoLimit_2");
			menuItems[7] = new ParameterMenuListItem("TIC_PresetQuantity_2");
			menuItems[8] = new ParameterMenuListItem("TIC_Control_2");
			menuItems[9] = new ParameterMenuListItem("TIC_InternalControl_2");
			menuItems[10] = new ParameterMenuListItem("TIC_Channel_2");
			menuItems[11] = new ParameterMenuListItem("TIC_TotUnit_2");
			return menuItems;
		}

		#endregion
	}
}
