/*
 * Lists the twenty-six parameter entries of one menu instance. GetList creates a new array on each
 * call, fills indices 0 to 25 in the order written, and returns it. Callers never receive a shared
 * copy.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class PulseFrequencyState_Menu_Instance_1_MenuItemsList : IEDDMenuItemsListProvider
	{
		#region IEDDMenuItemsListProvider Members

		public MenuListItem[] GetList()
		{
			// There are 26 slots for 26 assignments, and the two must stay in step. A missing
			// assignment leaves a null entry, and an extra one throws IndexOutOfRangeException.
			MenuListItem[] menuItems = new MenuListItem[26];
			// Names containing "Frequency" fill indices 0 to 8, and within that group they are in
			// alphabetical order.
			menuItems[0] = new ParameterMenuListItem("PFS_FrequencyDamping_1");
			menuItems[1] = new ParameterMenuListItem("PFS_FrequencyFailsafeMode_1");
			menuItems[2] = new ParameterMenuListItem("PFS_FrequencyFailsafeValue_1");
			menuItems[3] = new ParameterMenuListItem("PFS_FrequencyInputSelector_1");
			menuItems[4] = new ParameterMenuListItem("PFS_FrequencyMaxFrequency_1");
			menuItems[5] = new ParameterMenuListItem("PFS_FrequencyMaxValue_1");
			menuItems[6] = new ParameterMenuListItem("PFS_FrequencyMeasuringMode_1");
			menuItems[7] = new ParameterMenuListItem("PFS_FrequencyMinFrequency_1");
			menuItems[8] = new ParameterMenuListItem("PFS_FrequencyMinValue_1");
			menuItems[9] = new ParameterMenuListItem("PFS_OperatingMode_1");
			menuItems[10] = new ParameterMenuListItem("PFS_OutSignalInvert_1");
			// The "Pulse" names take indices 11 to 15, again in alphabetical order within the
			// group.
			menuItems[11] = new ParameterMenuListItem("PFS_PulseFailsafeMode_1");
			menuItems[12] = new ParameterMenuListItem("PFS_PulseInputSelector_1");
			menuItems[13] = new ParameterMenuListItem("PFS_PulseMeasuringMode_1");
			menuItems[14] = new ParameterMenuListItem("PFS_PulseValue_1");
			menuItems[15] = new ParameterMenuListItem("PFS_PulseWidth_1");
			// The four state switch entries at 16 to 19 are alphabetical. From index 20 onward the
			// order no longer follows the alphabet, so a new entry cannot be placed by sorting.
			menuItems[16] = new ParameterMenuListItem("PFS_StateSwitchOffDelay_1");
			menuItems[17] = new ParameterMenuListItem("PFS_StateSwitchOffValue_1");
			menuItems[18] = new ParameterMenuListItem("PFS_StateSwitchOnDelay_1");
			menuItems[19] = new ParameterMenuListItem("PFS_StateSwitchOnValue_1");
			menuItems[20] = new ParameterMenuListItem("PFS_StateMode_1");
			menuItems[21] = new ParameterMenuListItem("PFS_MessageSelector_1");
			menuItems[22] = new ParameterMenuListItem("PFS_LimitCheckSelector_1");
			menuItems[23] = new ParameterMenuListItem("PFS_DirectionCheckSelector_1");
			menuItems[24] = new ParameterMenuListItem("PFS_StateValueSelector_1");
			menuItems[25] = new ParameterMenuListItem("PFS_StateFailsafeMode_1");
			return menuItems;
		}

		#endregion
	}
}
