/*
 * Supplies the choices for a frequency input as an EnumItemsList. Each entry pairs a running
 * position with a numeric code and a LocalizedString from the DeviceModelResources set. The nested
 * enum repeats the same nine codes so other code can refer to them by name. Nothing ties the enum
 * to the list, so the two must be kept in step by hand.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class FrequencyInputSelector_ENUM16
		: IEDDEnumerationListProvider
	{
		/// <summary>
		/// Builds a new list on every call, so callers never share instances. Entries appear in
		/// position order 0 to 8, which is not the order of their codes: position 4 carries 708
		/// while its neighbours carry codes above 33000.
		/// </summary>
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 33004, new LocalizedString("DeviceModelResources", "Off", "e306fefd-e7eb-92d1-d20e-c56266574e94", "Off", "no description available")),
				new EnumListItem(1, 33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "5372746b-543b-0557-680d-a5ced5ceadea", "Volume flow", "no description available")),
				new EnumListItem(2, 32961, new LocalizedString("DeviceModelResources", "MassFlow", "574c6b6d-5de6-9fe5-c914-ced9c5a4af08", "Mass flow", "no description available")),
				new EnumListItem(3, 33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "c0abaedc-d56c-f52c-6779-39263b0a3071", "Corrected volume flow", "no description available")),
				new EnumListItem(4, 708, new LocalizedString("DeviceModelResources", "FlowVelocity", "434c6b6d-5648-0156-4970-354643c0c20e", "Flow velocity", "no description available")),
				new EnumListItem(5, 1132, new LocalizedString("DeviceModelResources", "Conductivity", "43496e6c-406a-fd4b-6281-3d4056c0c20e", "Conductivity", "no description available")),
				new EnumListItem(6, 1407, new LocalizedString("DeviceModelResources", "CorrectedConductivity", "bce0c6b5-b4d9-6cce-c5de-80ada6819c66", "Corrected conductivity", "no description available")),
				new EnumListItem(7, 33101, new LocalizedString("DeviceModelResources", "Temperature", "386b6c6e-525d-fa57-5e8c-26d6dbc9b3f3", "Temperature", "-")),
				new EnumListItem(8, 1042, new LocalizedString("DeviceModelResources", "ElectronicTemperature", "bbe2ddcc-b3a7-6bb8-dae4-a077b09597c2", "Electronic temperature", "no description available")),
			}
			);
			return myEnumList;
		}

        /// <summary>
        /// Members pair with list entries by value, not by spelling.
        /// FrequencyInputSelector_StdVolumeFlow = 33093 matches the entry keyed
        /// CorrectedVolumeFlow, and FrequencyInputSelector_ElectronicsTemperature = 1042 matches
        /// ElectronicTemperature.
        /// </summary>
        public enum FrequencyInputSelector_ENUM16_List : uint
        {
            FrequencyInputSelector_Off = 33004,  // 0x000080EC
            FrequencyInputSelector_VolumeFlow = 33122,  // 0x00008162
            FrequencyInputSelector_MassFlow = 32961,  // 0x000080C1
            FrequencyInputSelector_StdVolumeFlow = 33093,  // 0x00008145
            FrequencyInputSelector_FlowVelocity = 708,  // 0x000002C4
            FrequencyInputSelector_Conductivity = 1132,  // 0x0000046C
            FrequencyInputSelector_CorrectedConductivity = 1407,  // 0x0000057F
            FrequencyInputSelector_Temperature = 33101,  // 0x0000814D
            FrequencyInputSelector_ElectronicsTemperature = 1042,  // 0x00000412
        }
	}
}
