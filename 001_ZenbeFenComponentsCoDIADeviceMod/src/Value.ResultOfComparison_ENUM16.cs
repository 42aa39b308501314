/*
 * Supplies the six possible outcomes of a settings comparison as a localized list. GetList
 * rebuilds the list on every call, and the nested enum gives each outcome's code a name. List
 * entries and enum members appear in the same order with identical codes.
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
	public class ResultOfComparison_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// The final LocalizedString argument is "-" for the first four entries and "no
			// description available" for the last two. Positions 0–5 follow declaration order,
			// while the codes (for example 32934 at position 0 and 862 at position 5) are not
			// ordered.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 32934, new LocalizedString("DeviceModelResources", "SettingsIdentical", "24654a52-7527-2a3c-5354-1ddde8dab30d", "Settings identical", "-")),
				new EnumListItem(1, 32994, new LocalizedString("DeviceModelResources", "SettingsNotIdentical", "a2667e30-7303-305a-365b-245348231374", "Settings not identical", "-")),
				new EnumListItem(2, 32985, new LocalizedString("DeviceModelResources", "NoBackupAvailable", "045e4354-8430-0049-5e61-2b4e3832fd0e", "No backup available", "-")),
				new EnumListItem(3, 32854, new LocalizedString("DeviceModelResources", "BackupSettingsCorrupt", "6fc5c3c3-e08c-b526-386d-3331433b1775", "Backup settings corrupt", "-")),
				new EnumListItem(4, 33161, new LocalizedString("DeviceModelResources", "CheckNotDone", "1a614f52-7be1-3154-2d03-cbddd3a9b204", "Check not done", "no description available")),
				new EnumListItem(5, 862, new LocalizedString("DeviceModelResources", "DatasetIncompatible", "1e6f6463-522e-1755-5a66-2b523d0d1878", "Dataset incompatible", "no description available")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Two names drift from their list keys: NoDisplaydata (32985) pairs with
		/// NoBackupAvailable, and DisplayDataDefect (32854) pairs with BackupSettingsCorrupt. Match
		/// them by code.
		/// </summary>
		public enum ResultOfComparison_ENUM16_List:uint
		{
			ResultOfComparison_Identical = 32934,
			ResultOfComparison_NotIdentical = 32994,
			ResultOfComparison_NoDisplaydata = 32985,
			ResultOfComparison_DisplayDataDefect = 32854,
			ResultOfComparison_CheckNotDone = 33161,
			/// <summary>
			/// This is the only code in this enum below the 32xxx range.
			/// </summary>
			ResultOfComparison_Incompatible = 862,
		}
	}
}
