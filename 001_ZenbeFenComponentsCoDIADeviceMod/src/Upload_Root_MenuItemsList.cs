/*
 * Builds the forty-entry root list in two blocks. Indices 0 to 21 are ParameterMenuListItem
 * entries whose names end in "_ActInstance", and indices 22 to 39 are MenuMenuListItem entries
 * naming menu instances. Several of those menu names equal the class names of the other providers
 * in this document without the "_MenuItemsList" suffix, such as "CurrentOutput_Menu_Instance_1". A
 * fresh array is built on every call.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class Upload_Root_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		/// <summary>
		/// New item objects are created on each call, so no list is shared between callers.
		/// </summary>
		public MenuListItem[] GetList()
		{
			// The 40 slots are 22 parameter entries plus 18 menu entries. Adding to either block
			// means raising this size and renumbering the later indices, or a slot is left null or
			// the array overruns.
			MenuListItem[] menuItems = new MenuListItem[40];
			menuItems[0] = new ParameterMenuListItem("ConstAnalog_ActInstance");
			menuItems[1] = new ParameterMenuListItem("BlockTransfer_ActInstance");
			menuItems[2] = new ParameterMenuListItem("ModuleInfo_ActInstance");
			menuItems[3] = new ParameterMenuListItem("PulseFrequencyState_ActInstance");
			menuItems[4] = new ParameterMenuListItem("HeartbeatTechnology_ActInstance");
			menuItems[5] = new ParameterMenuListItem("TotalInventoryCounter_ActInstance");
			menuItems[6] = new ParameterMenuListItem("HARTInput_ActInstance");
			menuItems[7] = new ParameterMenuListItem("HARTBurstMessage_ActInstance");
			menuItems[8] = new ParameterMenuListItem("ConstDigital_ActInstance");
			menuItems[9] = new ParameterMenuListItem("Debug_ActInstance");
			menuItems[10] = new ParameterMenuListItem("CurrentOutput_ActInstance");
			menuItems[11] = new ParameterMenuListItem("Supervision_ActInstance");
			menuItems[12] = new ParameterMenuListItem("Standard_ActInstance");
			menuItems[13] = new ParameterMenuListItem("CDIEthernet_ActInstance");
			menuItems[14] = new ParameterMenuListItem("HARTOutput_ActInstance");
			menuItems[15] = new ParameterMenuListItem("Device_ActInstance");
			menuItems[16] = new ParameterMenuListItem("Flow_ActInstance");
			menuItems[17] = new ParameterMenuListItem("MIDSensor_ActInstance");
			menuItems[18] = new ParameterMenuListItem("HeartbeatResultsMIDSensor_ActInstance");
			menuItems[19] = new ParameterMenuListItem("Display_ActInstance");
			menuItems[20] = new ParameterMenuListItem("SystemUnit_ActInstance");
			menuItems[21] = new ParameterMenuListItem("InventoryCounter_ActInstance");
			// From here on each entry is a MenuMenuListItem rather than a parameter item.
			// Instances of one component sit side by side: TotalInventoryCounter instances 1 to 3
			// at indices 23 to 25, and HARTBurstMessage instances 1 to 3 at 27 to 29.
			menuItems[22] = new MenuMenuListItem("PulseFrequencyState_Menu_Instance_1");
			menuItems[23] = new MenuMenuListItem("TotalInventoryCounter_Menu_Instance_1");
			menuItems[24] = new MenuMenuListItem("TotalInventoryCounter_Menu_Instance_2");
			menuItems[25] = new MenuMenuListItem("TotalInventoryCounter_Menu_Instance_3");
			menuItems[26] = new MenuMenuListItem("HARTInput_Menu_Instance_1");
			menuItems[27] = new MenuMenuListItem("HARTBurstMessage_Menu_Instance_1");
			menuItems[28] = new MenuMenuListItem("HARTBurstMessage_Menu_Instance_2");
			menuItems[29] = new MenuMenuListItem("HARTBurstMessage_Menu_Instance_3");
			menuItems[30] = new MenuMenuListItem("CurrentOutput_Menu_Instance_1");
			menuItems[31] = new MenuMenuListItem("Supervision_Menu_Instance_1");
			menuItems[32] = new MenuMenuListItem("Standard_Menu_Instance_1");
			menuItems[33] = new MenuMenuListItem("CDIEthernet_Menu_Instance_1");
			menuItems[34] = new MenuMenuListItem("HARTOutput_Menu_Instance_1");
			menuItems[35] = new MenuMenuListItem("Device_Menu_Instance_1");
			menuItems[36] = new MenuMenuListItem("Flow_Menu_Instance_1");
			menuItems[37] = new MenuMenuListItem("MIDSensor_Menu_Instance_1");
			menuItems[38] = new MenuMenuListItem("Display_Menu_Instance_1");
			menuItems[39] = new MenuMenuListItem("SystemUnit_Menu_Instance_1");
			return menuItems;
		}

		#endregion
	}
}
