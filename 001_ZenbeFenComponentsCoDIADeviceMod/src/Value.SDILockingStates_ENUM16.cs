/*
 * Supplies the eight locking states as a localized list, rebuilt on each GetList call. The nested
 * enum names the same codes in the same order. Most codes form the consecutive run 331–337, with
 * one entry from a different range placed in the middle.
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
	public class SDILockingStates_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Position 5 (None, code 32989) sits between 335 and 336, so codes 336 and 337 end up
			// at positions 6 and 7. Neither position nor list order tracks the numeric code.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 331, new LocalizedString("DeviceModelResources", "HardwareLocked", "db3a5e72-7a53-1e2f-394f-3243452172b8", "Hardware locked", "no description available")),
				new EnumListItem(1, 332, new LocalizedString("DeviceModelResources", "SILLocked", "f64f394c-eae9-adc2-ecf7-bec7bda35ac8", "SIL locked", "no description available")),
				new EnumListItem(2, 333, new LocalizedString("DeviceModelResources", "UpDownloadActive", "583b3f2c-4f55-2d2d-6d5a-10253b37dc34", "Up-/download active", "no description available")),
				new EnumListItem(3, 334, new LocalizedString("DeviceModelResources", "CustodyTransferActive", "36a5e7de-eec1-4f77-c5e2-abb74c37c73e", "Custody transfer active", "no description available")),
				new EnumListItem(4, 335, new LocalizedString("DeviceModelResources", "TemporarilyLocked", "4c496772-8264-0d3c-564c-48244f20dd1e", "Temporarily locked", "no description available")),
				new EnumListItem(5, 32989, new LocalizedString("DeviceModelResources", "None", "93def90a-04d9-98c6-f5f8-5f7474570e59", "None", "no description available")),
				new EnumListItem(6, 336, new LocalizedString("DeviceModelResources", "WHGLocked", "f6533847-eae9-adc2-ecf7-becbbc9e5ac8", "WHG locked", "no description available")),
				new EnumListItem(7, 337, new LocalizedString("DeviceModelResources", "FDALocked", "f6423441-eae9-adc2-ecf7-bebab8985ac8", "FDA locked", "no description available")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Values must equal the codes passed to EnumListItem above. A state added in one place and
		/// not the other leaves a code with no named member or a member with no list entry.
		/// </summary>
		public enum SDILockingStates_ENUM16_List:uint
		{
			SDILockingStates_SDIHardwareLocked = 331,
			SDILockingStates_SDISILLocked = 332,
			SDILockingStates_SDIUDLActiveLocked = 333,
			SDILockingStates_SDICustodyTransferActive = 334,
			/// <summary>
			/// This member pairs with resource key TemporarilyLocked, not a key containing
			/// "Software"; code 335 is what ties them together.
			/// </summary>
			SDILockingStates_SDISoftwareLocked = 335,
			SDILockingStates_SDINone = 32989,
			SDILockingStates_SDIWHGLocked = 336,
			SDILockingStates_SDIFDALocked = 337,
		}
	}
}
