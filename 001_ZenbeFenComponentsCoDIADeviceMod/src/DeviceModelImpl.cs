/*
 * Defines part of a device model: two attribute dependencies that turn menu items on or off from
 * the values of other data objects, and a set of enumeration list providers that build localized
 * choice lists. Each dependency reads its inputs from the inherited _arguments array. It then sets
 * validity flags on the menu data object it is attached to, and finally passes the menu's
 * "MenuItems" attribute to calcInfo.CheckAttribute. Each provider's GetList fills a new
 * EnumListItem array on every call and wraps it in an EnumItemsList. Each list item pairs a list
 * position with a device value and a localized label. The classes share no state with each other.
 */
using System;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Common;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Interfaces.Frameworks.DataObjects.Framework;
using System.Xml.Serialization;
using CoDIA.Infrastructure.Logging;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.Data;
using CoDIA.Infrastructure.Exceptions.DynamicDescription;
using CoDIA.Infrastructure.Localization;
using CoDIA.BasicDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// Dependency that controls menu item 22 of the attached menu from its second argument. For
	/// example, an argument value of 0 makes item 22 invalid, while a value of 1 or 7 makes it
	/// valid.
	/// </summary>
	public class Upload_Root_MenuItemsList_GlobalDep : AttributeDependency
	{
		public override void DoCalculate(CalcInfo calcInfo)
        {
            // The dependency must be attached to an EDDMenuDataObject. The as-cast gives null for
            // any other type, and the SetItemValidity calls below need a real object.
            EDDMenuDataObject menu_obj = this.DataObject as EDDMenuDataObject;
			// Arguments are matched by position: index 0 and index 1 are both expected to be
			// unsigned 32-bit data objects. A different type at either position turns into null
			// through the as-cast.
			EDDU32DataObject attr0 = _arguments[0] as EDDU32DataObject;
			EDDU32DataObject attr1 = _arguments[1] as EDDU32DataObject;
			calcInfo.CheckArgument(attr0);
			calcInfo.CheckArgument(attr1);
		
            Log.Debug(this,"Dependency:Upload started to change menu item visibility from UploadParameterItemsList");
			// The test is a threshold, not a match on one value, so every value from 1 upward
			// gives the same result.
			if (attr1.Value >= 1) {
						// Only the item at position 22 is touched. All other menu items keep
						// whatever validity they already had.
						menu_obj.SetItemValidity((int)22, true);
            } else {
						menu_obj.SetItemValidity((int)22, false);
            }
			// Runs after the validity change in either branch, so calcInfo sees the MenuItems
			// attribute with item 22 already updated.
			calcInfo.CheckAttribute(menu_obj, "MenuItems");
        }
	}
	/// <summary>
	/// Dependency that picks which of menu items 0 and 1 is valid from a single enumerated
	/// argument. A value of 0 makes only item 0 valid, and 1 makes only item 1 valid. Any other
	/// value, such as 2, makes both items invalid because neither equality test matches.
	/// </summary>
	public class Download_Root_MenuItemsList_GlobalDep : AttributeDependency
	{
		public override void DoCalculate(CalcInfo calcInfo)
        {
            EDDMenuDataObject menu_obj = this.DataObject as EDDMenuDataObject;
			// Only argument position 0 is read, and it is expected to be a 16-bit enumerated data
			// object; any other type becomes null through the as-cast.
			EDDEnumerated16DataObject attr0 = _arguments[0] as EDDEnumerated16DataObject;

            Log.Debug(this,"Dependency:Download started to change menu item visibility from Download_Root");
			// The two items are tested separately, not as one if/else pair. This is why a value
			// outside 0 and 1 ends with both items invalid rather than one of them.
			if (attr0.Value == 0) {
				menu_obj.SetItemValidity(0, true);
			} else {
				menu_obj.SetItemValidity(0, false);
            }
			if (attr0.Value == 1) {
				menu_obj.SetItemValidity(1, true);
			} else {
				menu_obj.SetItemValidity(1, false);
			}
			// Called once, after both items have been set, so the MenuItems attribute is checked
			// in its final state.
			calcInfo.CheckAttribute(menu_obj, "MenuItems");
        }
	}
	/// <summary>
	/// Provider for a two-entry choice list. Here the enum members give the array slot, the list
	/// index and the item value all at once, so position 0 holds value 0 and position 1 holds value
	/// 1.
	/// </summary>
	public class DownloadMode_ENUM8 : IEDDEnumerationListProvider
	{
		/// <summary>
		/// The members are used directly as array indices in GetList. They must therefore stay
		/// contiguous from 0 and smaller than the array length of 2. A new member needs a larger
		/// array as well as a new assignment.
		/// </summary>
		public enum DownloadMode_ENUM8_List : int
		{
			Download_DLInitiateSmooth = 0,
			Download_DLInitiateStrict = 1,
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[2];
			// Unlike most providers here, this item gets two LocalizedString arguments. Both use
			// the same resource key and default text but different id strings.
			myList[(int)DownloadMode_ENUM8_List.Download_DLInitiateSmooth] = new EnumListItem((int)DownloadMode_ENUM8_List.Download_DLInitiateSmooth, (uint)DownloadMode_ENUM8_List.Download_DLInitiateSmooth, new LocalizedString("DeviceModelResources", "DownloadToDifferentDevice", "ccd3d6b3-8f57-4e69-6f9f-6e4a6d804376", "Download to different device", "no description available"), new LocalizedString("DeviceModelResources", "DownloadToDifferentDevice", "90e6faac-f1f8-afca-c2a9-40525b676676", "Download to different device", "no description available"));
			myList[(int)DownloadMode_ENUM8_List.Download_DLInitiateStrict] = new EnumListItem((int)DownloadMode_ENUM8_List.Download_DLInitiateStrict, (uint)DownloadMode_ENUM8_List.Download_DLInitiateStrict, new LocalizedString("DeviceModelResources", "DownloadToIdenticalDevice", "ccd3d6b3-8f5c-4968-77ae-654860784376", "Download to identical device", "no description available"), new LocalizedString("DeviceModelResources", "DownloadToIdenticalDevice", "8ed9f2ac-f1f8-afca-c2a9-454d5a6f756d", "Download to identical device", "no description available"));
			// A new EnumItemsList is built on every call, so callers never share one list
			// instance.
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}

	/// <summary>
	/// Provider for the two dataset choices. It follows the same pattern as the download mode list:
	/// each enum member is the slot, the index and the value.
	/// </summary>
	public class DownloadDataset_ENUM16 : IEDDEnumerationListProvider
	{
		public enum DownloadDataset_ENUM16_List : int
		{
			DownloadDataset_Restore = 0, //string[e0fb9a9b-9467-275a-4d7c-40385c3e4b9a]
			DownloadDataset_Clone = 1, //string[cffb100e-f9d7-95cc-dd84-3138633e249a]
		}
		/// <summary>
		/// The values here are single bits derived from the list values above: Restore 0 gives 1
		/// &lt;&lt; 0 = 1, and Clone 1 gives 1 &lt;&lt; 1 = 2.
		/// </summary>
		public enum BitDownloadDataset_ENUM16_List : int
		{
			BitDownloadDataset_Restore = 1,

			BitDownloadDataset_Clone = 2, 
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[2];
			// The labels are looked up by the resource keys Dataset_AllParameters and
			// Dataset_DuplicateMeasurement, not by the enum member names. Renaming an enum member
			// therefore leaves the displayed text unchanged.
			myList[(int)DownloadDataset_ENUM16_List.DownloadDataset_Restore] = new EnumListItem((int)DownloadDataset_ENUM16_List.DownloadDataset_Restore, (uint)DownloadDataset_ENUM16_List.DownloadDataset_Restore, new LocalizedString("DeviceModelResources", "Dataset_AllParameters", "e0fb9a9b-9467-275a-4d7c-40385c3e4b9a", "Restore", "no description available"));
			myList[(int)DownloadDataset_ENUM16_List.DownloadDataset_Clone] = new EnumListItem((int)DownloadDataset_ENUM16_List.DownloadDataset_Clone, (uint)DownloadDataset_ENUM16_List.DownloadDataset_Clone, new LocalizedString("DeviceModelResources", "Dataset_DuplicateMeasurement", "cffb100e-f9d7-95cc-dd84-3138633e249a", "Clone", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Provider whose list positions and item values differ. Position 0 carries 32809, position 1
	/// carries 946 and position 2 carries 947, so choosing the second entry yields 946.
	/// </summary>
	public class AmplifierGainMode_ENUM16 : IEDDEnumerationListProvider
	{
		/// <summary>
		/// The UInt32 base type matches the unsigned item values. GetList repeats these numbers as
		/// literals rather than reading the enum, so a changed value must be edited in both places.
		/// </summary>
		public enum AmplifierGainMode_ENUM16_List : UInt32
		{
			AmplifierGainMode_Auto = 32809, //DeviceModelResources.Auto
			AmplifierGainMode_LHLow = 946, //string[b2d6fc11-f9ca-99dc-7ca0-387e654b4388]
			AmplifierGainMode_LHHigh = 947, //string[b2d2f601-03dd-72ce-e309-387e654b4388]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			// The array length must equal the number of items written below. A slot that is left
			// unfilled stays null inside the list.
			EnumListItem[] myList = new EnumListItem[3];
			myList[0] = new EnumListItem(0, 32809, new LocalizedString("DeviceModelResources", "Auto", "dffefcf8-dbf3-9ed4-7ca0-387e654b437d", "Auto", "-"));
			myList[1] = new EnumListItem(1, 946, new LocalizedString("DeviceModelResources", "Low", "b2d6fc11-f9ca-99dc-7ca0-387e654b4388", "Low", "no description available"));
			myList[2] = new EnumListItem(2, 947, new LocalizedString("DeviceModelResources", "High", "b2d2f601-03dd-72ce-e309-387e654b4388", "High", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Two-entry provider mapping position 0 to value 271 and position 1 to value 272. As above,
	/// the enum holds the values and GetList repeats them as literals.
	/// </summary>
	public class AmPm_ENUM16 : IEDDEnumerationListProvider
	{
		public enum AmPm_ENUM16_List : UInt32
		{
			AmPm_Am = 271, //string[6b80689d-944d-5004-1332-ea0f01e5e31c]
			AmPm_Pm = 272, //string[6b80779d-945c-5004-1332-ea0f01e5e31c]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[2];
			myList[0] = new EnumListItem(0, 271, new LocalizedString("DeviceModelResources", "Am", "6b80689d-944d-5004-1332-ea0f01e5e31c", "AM", "no description available"));
			myList[1] = new EnumListItem(1, 272, new LocalizedString("DeviceModelResources", "Pm", "6b80779d-945c-5004-1332-ea0f01e5e31c", "PM", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Two-entry provider whose values do not rise with position: position 0 carries 22 and
	/// position 1 carries 1. Code that looks items up must therefore use the value, not the
	/// position.
	/// </summary>
	public class AutoIPActiv_ENUM8 : IEDDEnumerationListProvider
	{
		public enum AutoIPActiv_ENUM8_List : UInt32
		{
			AutoIPActiv_No = 22, //DeviceModelResources.No
			AutoIPActiv_Yes = 1, //DeviceModelResources.Yes
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[2];
			myList[0] = new EnumListItem(0, 22, new LocalizedString("DeviceModelResources", "No", "6d6a7771-9880-4c7a-7280-5a6e4f55eb40", "No", "-"));
			myList[1] = new EnumListItem(1, 1, new LocalizedString("DeviceModelResources", "Yes", "6d6a7771-9880-4c7a-728b-5082603f51b3", "Yes", "-"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Six-entry provider. Position 0 maps to 32989, and positions 1 to 5 map to 204 to 208 in
	/// order, so for those positions the value is 203 plus the position. For example, position 3
	/// gives 206.
	/// </summary>
	public class BackupStatus_ENUM16 : IEDDEnumerationListProvider
	{
		public enum BackupStatus_ENUM16_List : UInt32
		{
			BackupStatus_None = 32989, //DeviceModelResources.None
			BackupStatus_StoreInProgress = 204, //string[46377c62-7852-2260-6df0-91f7dfcba2c1]
			BackupStatus_RestoreInProgress = 205, //string[a9c3cb39-8f51-2e5e-514e-1f24292c127f]
			BackupStatus_CloneInProgress = 206, //string[21555a65-8047-2f52-6d64-77e8e0c4afec]
			BackupStatus_DeleteInProgress = 207, //string[96494d62-7e49-2f28-6855-012636221d7d]
			BackupStatus_CompareInProgress = 208, //string[a9c3bc43-894d-205e-514e-102e2328047f]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			// Length 6 matches the highest position written, 5, plus one.
			EnumListItem[] myList = new EnumListItem[6];
			myList[0] = new EnumListItem(0, 32989, new LocalizedString("DeviceModelResources", "None", "d805fc83-a96d-5779-8691-397e6f4c377d", "None", "-"));
			myList[1] = new EnumListItem(1, 204, new LocalizedString("DeviceModelResources", "StoreInProgress", "46377c62-7852-2260-6df0-91f7dfcba2c1", "Store in progress", "no description available"));
			myList[2] = new EnumListItem(2, 205, new LocalizedString("DeviceModelResources", "BackupRestoreInProgress", "a9c3cb39-8f51-2e5e-514e-1f24292c127f", "Restore in progress", "no description available"));
			// The label for 206 is looked up under the key ImportInProgress, while the enum member
			// is called CloneInProgress. The displayed text follows the key.
			myList[3] = new EnumListItem(3, 206, new LocalizedString("DeviceModelResources", "ImportInProgress", "21555a65-8047-2f52-6d64-77e8e0c4afec", "Import in progress", "no description available"));
			myList[4] = new EnumListItem(4, 207, new LocalizedString("DeviceModelResources", "BackupDeleteInProgress", "96494d62-7e49-2f28-6855-012636221d7d", "Delete in progress", "no description available"));
			myList[5] = new EnumListItem(5, 208, new LocalizedString("DeviceModelResources", "BackupCompareInProgress", "a9c3bc43-894d-205e-514e-102e2328047f", "Compare in progress", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Six-entry provider with sparse values 1, 2, 3, 9, 33 and 48. Position and value are offset
	/// by one for the first three entries and diverge after that. For example, position 3 gives 9
	/// and position 4 gives 33.
	/// </summary>
	public class BurstCmdCodes_ENUM8 : IEDDEnumerationListProvider
	{
		public enum BurstCmdCodes_ENUM8_List : UInt32
		{
			BurstCmdCodes_Cmd1 = 1, //string[b405d70b-fabd-b6c0-d7d6-4a526e4b1d9d]
			BurstCmdCodes_Cmd2 = 2, //string[b405d70b-fabd-b6c0-d7d7-4a526e4b1e9d]
			BurstCmdCodes_Cmd3 = 3, //string[b405d70b-fabd-b6c0-d7d8-4a526e4b1f9d]
			BurstCmdCodes_Cmd9 = 9, //string[b405d70b-fabd-b6c0-d7de-4a526e4b259d]
			BurstCmdCodes_Cmd33 = 33, //string[d0d8d90b-07b0-c0cc-d005-7d856e4b1f71]
			BurstCmdCodes_Cmd48 = 48, //string[d0d8d90b-07b0-c0cc-d005-7e8a6e4b2076]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[6];
			myList[0] = new EnumListItem(0, 1, new LocalizedString("DeviceModelResources", "CommandX_1", "b405d70b-fabd-b6c0-d7d6-4a526e4b1d9d", "Command 1", "-"));
			myList[1] = new EnumListItem(1, 2, new LocalizedString("DeviceModelResources", "CommandX_2", "b405d70b-fabd-b6c0-d7d7-4a526e4b1e9d", "Command 2", "-"));
			myList[2] = new EnumListItem(2, 3, new LocalizedString("DeviceModelResources", "CommandX_3", "b405d70b-fabd-b6c0-d7d8-4a526e4b1f9d", "Command 3", "-"));
			myList[3] = new EnumListItem(3, 9, new LocalizedString("DeviceModelResources", "CommandX_9", "b405d70b-fabd-b6c0-d7de-4a526e4b259d", "Command 9", "-"));
			myList[4] = new EnumListItem(4, 33, new LocalizedString("DeviceModelResources", "CommandX_33", "d0d8d90b-07b0-c0cc-d005-7d856e4b1f71", "Command 33", "-"));
			myList[5] = new EnumListItem(5, 48, new LocalizedString("DeviceModelResources", "CommandX_48", "d0d8d90b-07b0-c0cc-d005-7e8a6e4b2076", "Command 48", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Two-entry provider where each position equals its value, 0 or 1, so an index can also be
	/// used as a device value here.
	/// </summary>
	public class BurstCtrlCodes_ENUM8 : IEDDEnumerationListProvider
	{
		public enum BurstCtrlCodes_ENUM8_List : UInt32
		{
			BurstCtrlCodes_Off = 0, //string[c0fbd0a4-a778-2673-7797-5e6e504d529d]
			BurstCtrlCodes_On = 1, //string[df956aa4-a778-2673-7797-5e6e50554b8d]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[2];
			myList[0] = new EnumListItem(0, 0, new LocalizedString("DeviceModelResources", "Off", "c0fbd0a4-a778-2673-7797-5e6e504d529d", "Off", "no description available"));
			myList[1] = new EnumListItem(1, 1, new LocalizedString("DeviceModelResources", "On", "df956aa4-a778-2673-7797-5e6e50554b8d", "On", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Five-entry provider where position equals value for 0 through 4. A new entry at position 5
	/// would keep this property only if it also gets value 5.
	/// </summary>
	public class BurstTriggerMode_ENUM8 : IEDDEnumerationListProvider
	{
		public enum BurstTriggerMode_ENUM8_List : UInt32
		{
			BurstTriggerMode_Continuous = 0, //string[4f7f5811-14e2-bfdc-e4c2-c9e1daaf9d23]
			BurstTriggerMode_Window = 1, //string[dff9ea1a-fdca-b3d7-e9ee-d173664643a7]
			BurstTriggerMode_Rising = 2, //string[e4fee90a-fdc5-b3dc-eeed-c17366463ea7]
			BurstTriggerMode_Falling = 3, //string[dd02e411-06d2-90ca-f1eb-c3e1cd46329f]
			BurstTriggerMode_OnChange = 4, //string[b4fddc11-06d8-a9b8-f3c2-c2d4d4ada0ac]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			EnumListItem[] myList = new EnumListItem[5];
			myList[0] = new EnumListItem(0, 0, new LocalizedString("DeviceModelResources", "Continuous", "4f7f5811-14e2-bfdc-e4c2-c9e1daaf9d23", "Continuous", "no description available"));
			myList[1] = new EnumListItem(1, 1, new LocalizedString("DeviceModelResources", "Window", "dff9ea1a-fdca-b3d7-e9ee-d173664643a7", "Window", "no description available"));
			myList[2] = new EnumListItem(2, 2, new LocalizedString("DeviceModelResources", "Rising", "e4fee90a-fdc5-b3dc-eeed-c17366463ea7", "Rising", "no description available"));
			myList[3] = new EnumListItem(3, 3, new LocalizedString("DeviceModelResources", "Falling", "dd02e411-06d2-90ca-f1eb-c3e1cd46329f", "Falling", "no description available"));
			myList[4] = new EnumListItem(4, 4, new LocalizedString("DeviceModelResources", "OnChange", "b4fddc11-06d8-a9b8-f3c2-c2d4d4ada0ac", "On change", "no description available"));
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
	/// <summary>
	/// Twenty-entry provider. The enum declaration order, which GetList follows, is not numeric
	/// order. Positions 0 to 11 hold a reordering of values 0 to 11: position 3 gives 6, position 4
	/// gives 3, and position 11 gives 5. Positions 12 to 19 then carry 100 and 244 to 250.
	/// </summary>
	public class BurstVariables_ENUM8 : IEDDEnumerationListProvider
	{
		public enum BurstVariables_ENUM8_List : UInt32
		{
			BurstVariables_VolumeFlow = 0, //string[56fac3fd-17ec-a3bc-ee04-d3dbbc9cc423]
			BurstVariables_MassFlow = 1, //string[b702ec09-07c2-a5d9-f2dd-caddc5485fb1]
			BurstVariables_StdVolumeFlow = 2, //string[55675755-7c28-2643-5c3d-0e4d3ecdb5f7]
			BurstVariables_FlowVelocity = 6, //string[375e5375-84de-b8df-dedd-caddbea9c022]
			BurstVariables_Conductivity = 3, //string[506f5b6f-97de-b8df-deda-cddca8cbbd17]
			BurstVariables_CorrectedConductivity = 4, //string[b3cc9edc-e79f-9238-5872-26261d3b2c9a]
			BurstVariables_ElectronicsTemperature = 7, //string[c8d2bea6-f1b3-8d94-5774-3d3d1c092b84]
			BurstVariables_Totalizer1Val = 8, //string[58646a4f-79d7-9ac7-ebf6-b2ddc9b7cc09]
			BurstVariables_Totalizer2Val = 9, //string[58646a4f-79d9-9ac7-ebf6-b2ddc9b7cc09]
			BurstVariables_Totalizer3Val = 10, //string[58646a4f-79db-9ac7-ebf6-b2ddc9b7cc09]
			BurstVariables_Density = 11, //string[da0af6f0-ebda-b2d9-e80c-d76e454c5ab1]
			BurstVariables_Temperature = 5, //string[4c7a4406-1de7-a9c5-d3fc-cbdebabeba23]
			BurstVariables_HARTinput = 100, //string[da04ed07-1cd4-8ca7-d1eb-a7dcb99db2ea]
			BurstVariables_PercentRange = 244, //string[266a4445-774b-11cb-dee7-c3e0b4b1cc16]
			BurstVariables_LoopCurrent = 245, //string[f7806276-7252-2d1e-ccfc-bfe1c2c8c013]
			BurstVariables_PrimaryVariable = 246, //string[d208f6e7-09e7-adc7-e104-c3cda1af55ab]
			BurstVariables_SecondaryVariable = 247, //string[dff9de04-21cb-a5d8-e8f8-c0dab9aba204]
			BurstVariables_TertiaryVariable = 248, //string[daf6ef0b-fdd6-b6cf-e0f9-cad3b4a0b4b2]
			BurstVariables_QuaternaryVariable = 249, //string[2d08ebf2-1aee-9ac7-f101-bfd0bec1ac04]
			BurstVariables_NotUsed = 250, //string[e4fae1f0-f5e4-b8bb-f2fc-c26e4f566093]
		}
		public EnumItemsList GetList()
		{
			EnumItemsList eList;
			// Length 20 matches the last position written, 19, plus one. Adding an entry means
			// raising this number and writing position 20.
			EnumListItem[] myList = new EnumListItem[20];
			myList[0] = new EnumListItem(0, 0, new LocalizedString("DeviceModelResources", "VolumeFlow", "56fac3fd-17ec-a3bc-ee04-d3dbbc9cc423", "Volume flow", "no description available"));
			myList[1] = new EnumListItem(1, 1, new LocalizedString("DeviceModelResources", "MassFlow", "b702ec09-07c2-a5d9-f2dd-caddc5485fb1", "Mass flow", "no description available"));
			// The label key is CorrectedVolumeFlow while the enum member is StdVolumeFlow. Lookup
			// uses the key passed here.
			myList[2] = new EnumListItem(2, 2, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "55675755-7c28-2643-5c3d-0e4d3ecdb5f7", "Corrected volume flow", "no description available"));
			myList[3] = new EnumListItem(3, 6, new LocalizedString("DeviceModelResources", "FlowVelocity", "375e5375-84de-b8df-dedd-caddbea9c022", "Flow velocity", "no description available"));
			myList[4] = new EnumListItem(4, 3, new LocalizedString("DeviceModelResources", "Conductivity", "506f5b6f-97de-b8df-deda-cddca8cbbd17", "Conductivity", "no description available"));
			myList[5] = new EnumListItem(5, 4, new LocalizedString("DeviceModelResources", "CorrectedConductivity", "b3cc9edc-e79f-9238-5872-26261d3b2c9a", "Corrected conductivity", "no description available"));
			myList[6] = new EnumListItem(6, 7, new LocalizedString("DeviceModelResources", "ElectronicTemperature", "c8d2bea6-f1b3-8d94-5774-3d3d1c092b84", "Electronic temperature", "no description available"));
			myList[7] = new EnumListItem(7, 8, new LocalizedString("DeviceModelResources", "TotalizerX_1", "58646a4f-79d7-9ac7-ebf6-b2ddc9b7cc09", "Totalizer 1", "no description available"));
			myList[8] = new EnumListItem(8, 9, new LocalizedString("DeviceModelResources", "TotalizerX_2", "58646a4f-79d9-9ac7-ebf6-b2ddc9b7cc09", "Totalizer 2", "no description available"));
			myList[9] = new EnumListItem(9, 10, new LocalizedString("DeviceModelResources", "TotalizerX_3", "58646a4f-79db-9ac7-ebf6-b2ddc9b7cc09", "Totalizer 3", "no description available"));
			myList[10] = new EnumListItem(10, 11, new LocalizedString("DeviceModelResources", "Density", "da0af6f0-ebda-b2d9-e80c-d76e454c5ab1", "Density", "no description available"));
			// Value 5 sits at position 11, after Density (value 11) at position 10. This is
			// because list order follows the enum declaration, not the numbers.
			myList[11] = new EnumListItem(11, 5, new LocalizedString("DeviceModelResources", "Temperature", "4c7a4406-1de7-a9c5-d3fc-cbdebabeba23", "Temperature", "-"));
			// Value 100 is the first value outside the 0 to 11 block, and the values from position
			// 13 on rise by one each up to 250 at position 19.
			myList[12] = new EnumListItem(12, 100, new LocalizedString("DeviceModelResources", "HARTInputX", "da04ed07-1cd4-8ca7-d1eb-a7dcb99db2ea", "HART input", "no description available"));
			myList[13] = new EnumListItem(13, 244, new LocalizedString("DeviceModelResources", "PercentOfRange", "266a4445-774b-11cb-dee7-c3e0b4b1cc16", "Percent Of Range", "no description available"));
			myList[14] = new EnumListItem(14, 245, new LocalizedString("DeviceModelResources", "MeasuredCurrentX", "f7806276-7252-2d1e-ccfc-bfe1c2c8c013", "Measured current ", "no description available"));
			myList[15] = new EnumListItem(15, 246, new LocalizedString("DeviceModelResources", "PV", "d208f6e7-09e7-adc7-e104-c3cda1af55ab", "Primary variable (PV)", "no description available"));
			myList[16] = new EnumListItem(16, 247, new LocalizedString("DeviceModelResources", "SV", "dff9de04-21cb-a5d8-e8f8-c0dab9aba204", "Secondary variable (SV)", "no description available"));
			myList[17] = new EnumListItem(17, 248, new LocalizedString("DeviceModelResources", "TV", "daf6ef0b-fdd6-b6cf-e0f9-cad3b4a0b4b2", "Tertiary variable (TV)", "no description available"));
			myList[18] = new EnumListItem(18, 249, new LocalizedString("DeviceModelResources", "QV", "2d08ebf2-1aee-9ac7-f101-bfd0bec1ac04", "Quaternary variable (QV)", "no description available"));
			myList[19] = new EnumListItem(19, 250, new LocalizedString("DeviceModelResources", "NotUsed", "e4fae1f0-f5e4-b8bb-f2fc-c26e4f566093", "Not used", "-"));
			// The finished array is handed to EnumItemsList in position order, so the list shows
			// Volume flow first and Not used last.
			eList = new EnumItemsList(myList);
			return (eList);
		}
	}
}
