/*
 * Builds the fixed list of fifteen parameter menu entries for one menu instance. Each call to
 * GetList allocates a new array, fills every slot with a ParameterMenuListItem named by a string
 * ending in "_1", and returns it.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class CurrentOutput_Menu_Instance_1_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// The length 15 must match the number of filled slots. A sixteenth assignment would
			// throw IndexOutOfRangeException, and a slot left unfilled would be returned as null.
			MenuListItem[] menuItems = new MenuListItem[15];
			menuItems[0] = new ParameterMenuListItem("CO_TauDamping_1");
			menuItems[1] = new ParameterMenuListItem("CO_FailsafeMode_1");
			menuItems[2] = new ParameterMenuListItem("CO_FailsafeValue_1");
			menuItems[3] = new ParameterMenuListItem("CO_FixedValue_1");
			menuItems[4] = new ParameterMenuListItem("CO_InputSelector_1");
			menuItems[5] = new ParameterMenuListItem("CO_MeasuringMode_1");
			menuItems[6] = new ParameterMenuListItem("CO_OperatingMode_1");
			menuItems[7] = new ParameterMenuListItem("CO_ZoomMode_1");
			menuItems[8] = new ParameterMenuListItem("CO_InputSelOffVisible_1");
			menuItems[9] = new ParameterMenuListItem("CO_CorrGain_1");
			menuItems[10] = new ParameterMenuListItem("CO_CorrOffset_1");
			menuItems[11] = new ParameterMenuListItem("CO_Input04mA_1");
			menuItems[12] = new ParameterMenuListItem("CO_Input20mA_1");
			menuItems[13] = new ParameterMenuListItem("CO_PowerOnMode_1");
			menuItems[14] = new ParameterMenuListItem("CO_PowerOnValue_1");
			return menuItems;
		}

		#endregion
	}
}
