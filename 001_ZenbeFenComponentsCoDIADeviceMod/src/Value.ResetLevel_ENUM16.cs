/*
 * Supplies the fixed set of choices for a reset setting as 19 localized list items. GetList builds
 * an array of EnumListItem entries and wraps it in an EnumItemsList. Each entry pairs a position
 * 0–18 with a numeric code and a LocalizedString from the DeviceModelResources set. The nested
 * enum declares the same codes in the same order, so a raw code can be cast to
 * ResetLevel_ENUM16_List. The class has no fields, and nothing is cached between calls.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Infrastructure.Localization;
using CoDIA.Services;
using CoDIA.Services.CommunicationSessions.MessageAuthorities;
using CoDIA.Services.Extension.EDDDataObjects;
using CoDIA.Services.Extension.EDDDataObjects.Value;
using CoDIA.Services.Messages;
using CoDIA.Services.Messages.Contracts.Codia;
using CoDIA.Services.Messages.Contracts.DataObjects.List;
using CoDIA.Services.Messages.Contracts.Session;
using CoDIA.Services.Messages.Utils.MessageBuilders;
using CoDIA.Services.Messages.Utils.MessageProcessor;
using CoDIA.Services.Responses.DataObjects.List;
using CoDIA.Infrastructure;
using CoDIA.Extension.DataTypes;
using CoDIA.BasicDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// The provider contract comes from IEDDEnumerationListProvider; this class meets it through
	/// GetList alone.
	/// </summary>
	public class ResetLevel_ENUM16
		: IEDDEnumerationListProvider
	{
		/// <summary>
		/// Builds the whole list from scratch on every call, so each caller receives its own
		/// EnumItemsList and its own item objects.
		/// </summary>
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Positions run 0–18 in declaration order, but the codes are not sorted. For example,
			// entry 12 carries 1006, entry 13 carries 1005 and entry 14 carries 1004, so a
			// position cannot be worked out from a code. Resource keys also differ from enum
			// member names in places: key RestartDevice at code 33125 pairs with
			// ResetLevel_Warmstart, and ToDeliverySettings at 33052 pairs with
			// ResetLevel_ToDeliveryState. Match entries by code, not by name.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 32823, new LocalizedString("DeviceModelResources", "Cancel", "c404d6fa-1871-4f63-5693-597266633b82", "Cancel", "no description available")),
				new EnumListItem(1, 33056, new LocalizedString("DeviceModelResources", "ToSWDefaults", "4c02e709-0bc5-beb6-bee5-a3cca6d1ae15", "To SW-defaults", "no description available")),
				new EnumListItem(2, 33052, new LocalizedString("DeviceModelResources", "ToDeliverySettings", "48881a6f-815a-1e31-2384-73d9d9c9c80a", "To delivery settings", "no description available")),
				new EnumListItem(3, 33125, new LocalizedString("DeviceModelResources", "RestartDevice", "d7f4c5fa-1fe5-b0d5-ded7-c2f2ddcea2b1", "Restart device", "no description available")),
				new EnumListItem(4, 33089, new LocalizedString("DeviceModelResources", "StartFactoryDefault", "4c4b4772-6446-283e-2078-27423e1e1315", "Start factory default", "no description available")),
				new EnumListItem(5, 33087, new LocalizedString("DeviceModelResources", "StartCustomerSettings", "a7dec83e-9338-2947-4875-2d3c4e0e1990", "Start customer settings", "no description available")),
				new EnumListItem(6, 33096, new LocalizedString("DeviceModelResources", "ToStop", "d705e395-ab71-4f63-66a6-5a7f604b4b92", "Stop", "no description available")),
				new EnumListItem(7, 995, new LocalizedString("DeviceModelResources", "ProductionReset", "2569396e-94d0-9fd5-d209-cfd6eac3bf17", "Production reset", "no description available")),
				new EnumListItem(8, 1000, new LocalizedString("DeviceModelResources", "DefaultPlantData", "20634378-6417-2539-18db-b6d6d7d8bc04", "Default plant data", "no description available")),
				new EnumListItem(9, 1001, new LocalizedString("DeviceModelResources", "DefaultPCBData", "e81c196b-81d2-aea7-bcfd-b2e5e2d7a0d2", "Default PCB data", "no description available")),
				new EnumListItem(10, 1002, new LocalizedString("DeviceModelResources", "DefaultSensorData", "3d574c73-9125-231c-1a6b-f6d5dcc4c5fe", "Default sensor data", "no description available")),
				new EnumListItem(11, 1003, new LocalizedString("DeviceModelResources", "DefaultSystemData", "515c616e-8d1b-1e1c-1a6b-f6d5dcc4c5fe", "Default system data", "no description available")),
				new EnumListItem(12, 1006, new LocalizedString("DeviceModelResources", "DeletePowerfailStorage", "b6c5366b-8440-2e0b-2b66-25272e310b75", "Delete powerfail storage", "no description available")),
				new EnumListItem(13, 1005, new LocalizedString("DeviceModelResources", "DeleteAmplifierStorage", "4447426c-8746-2f16-106c-363b51275e1a", "Delete Amplifier storage", "no description available")),
				new EnumListItem(14, 1004, new LocalizedString("DeviceModelResources", "DeleteDat", "d7f4b7fa-18d6-c3c8-9bf8-cb74755c20a0", "Delete DAT", "no description available")),
				new EnumListItem(15, 1019, new LocalizedString("DeviceModelResources", "HistoryReset", "3c7ee208-25d0-97cc-d81a-cec6ecbb891c", "History reset", "no description available")),
				new EnumListItem(16, 1020, new LocalizedString("DeviceModelResources", "AcknowledgeDefaultedParameters", "9ce386e7-ea37-2411-2c66-29133f3c0486", "Confirm defaulted parameter", "no description available")),
				new EnumListItem(17, 1409, new LocalizedString("DeviceModelResources", "DeleteOnBoardDataCPUModem", "74d87ab0-cc70-72ac-6cae-5739243ef357", "Delete OnBoard Data CPU Modem", "no description available")),
				new EnumListItem(18, 1408, new LocalizedString("DeviceModelResources", "DeleteTDAT", "c40ad2d9-11dd-b4d7-bceb-9bb5c95c3083", "Delete T-DAT", "no description available")),
			};
			// The array is handed over whole; the order given here is the order of the resulting
			// list.
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Each member's value equals the code of the list entry at the same position. Nothing in
		/// this class checks that the two stay in step, so an added or removed reset level has to
		/// be changed in both places.
		/// </summary>
		public enum ResetLevel_ENUM16_List:uint
		{
			/// <summary>
			/// The codes fall into two ranges: 32823–33125 for the first seven members and 995–1409
			/// for the rest. The uint base type holds both ranges.
			/// </summary>
			ResetLevel_Cancel = 32823,
			ResetLevel_ToSWDefaults = 33056,
			ResetLevel_ToDeliveryState = 33052,
			ResetLevel_Warmstart = 33125,
			ResetLevel_StartFactoryDefault = 33089,
			ResetLevel_StartCustomerSettings = 33087,
			ResetLevel_Stop = 33096,
			ResetLevel_ProductionRst = 995,
			ResetLevel_DefaultPlantData = 1000,
			ResetLevel_DefaultPCBData = 1001,
			ResetLevel_DefaultSensorData = 1002,
			ResetLevel_DefaultSystemData = 1003,
			ResetLevel_DeletePowerfailArea = 1006,
			ResetLevel_DeleteAmpEeprom = 1005,
			ResetLevel_DeleteDat = 1004,
			ResetLevel_RstErrHistory = 1019,
			ResetLevel_AckDefaultized = 1020,
			ResetLevel_DeleteOnBoardDataCPUModem = 1409,
			ResetLevel_DeleteTDat = 1408,
		}
	}
}
