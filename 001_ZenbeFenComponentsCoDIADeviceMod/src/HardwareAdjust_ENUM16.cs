/*
 * Supplies the ten choices for a hardware adjustment action as an EnumItemsList, pairing each
 * position 0 to 9 with a numeric code and a localized label. The codes are repeated in a nested
 * uint enum for use by name. Several labels are keyed with a UniversalFiller_ prefix, which the
 * enum names leave out.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class HardwareAdjust_ENUM16
		: IEDDEnumerationListProvider
	{
		/// <summary>
		/// Allocates a new list on each call. Alarm here uses code 248, the same code the HART
		/// failsafe list gives its Alarm entry. Cancel here is 32823, but Cancel in the HistoROM
		/// backup list is 32982, so a code only has meaning within its own list.
		/// </summary>
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 32823, new LocalizedString("DeviceModelResources", "Cancel", "c705e7e5-fbbb-aad3-f4a5-5f6e444e46a1", "Cancel", "no description available")),
				new EnumListItem(1, 33096, new LocalizedString("DeviceModelResources", "ToStop", "c1ecf7f5-0fbc-b76e-88a5-5f6e546147ae", "Stop", "no description available")),
				new EnumListItem(2, 248, new LocalizedString("DeviceModelResources", "Alarm", "d4f7c90f-fbbf-b46e-88a5-5f6e465f4aad", "Alarm", "no description available")),
				new EnumListItem(3, 565, new LocalizedString("DeviceModelResources", "UniversalFiller_GainLow", "1b6d7261-371d-1a53-3a87-4acfb494aa19", "GainLow", "no description available")),
				new EnumListItem(4, 566, new LocalizedString("DeviceModelResources", "UniversalFiller_GainHigh", "176e557d-59e9-1741-6d53-3b4912ba8716", "GainHigh", "no description available")),
				new EnumListItem(5, 571, new LocalizedString("DeviceModelResources", "UniversalFiller_CoilWindowLow", "9bc7d2c4-bfa0-7743-7264-f74c173ffd86", "CoilWindowLow", "no description available")),
				new EnumListItem(6, 1128, new LocalizedString("DeviceModelResources", "SetDAC", "a3dbe7f5-00c1-8baf-cba5-5f6e54524c82", "Set DAC", "no description available")),
				new EnumListItem(7, 780, new LocalizedString("DeviceModelResources", "UniversalFiller_Switch Coil Current", "0deb94ec-975e-6693-d0a4-74b7ad954f07", "Switch Coil Current", "no description available")),
				new EnumListItem(8, 573, new LocalizedString("DeviceModelResources", "UniversalFiller_CoilLow", "1b6d7261-332b-1a51-3a87-4acfb0a2aa17", "CoilLow", "no description available")),
				new EnumListItem(9, 376, new LocalizedString("DeviceModelResources", "UniversalFiller_Def. selfcheck", "7c8ae2ce-cd8c-57a3-c2da-934c04eb126f", "Def. selfcheck", "no description available")),
			}
			);
			return myEnumList;
		}

        /// <summary>
        /// Match members to entries by value. HardwareAdjust_Error = 248 is the Alarm entry and
        /// HardwareAdjust_Stop = 33096 is ToStop. HardwareAdjust_DefaultSelfcheck = 376 is the
        /// entry keyed 'UniversalFiller_Def. selfcheck'. Keys that contain spaces and dots are
        /// passed exactly as written, so any lookup must use the same string.
        /// </summary>
        public enum HardwareAdjust_ENUM16_List : uint
        {
            HardwareAdjust_Cancel = 32823,  // 0x00008037
            HardwareAdjust_Stop = 33096,  // 0x00008148
            HardwareAdjust_Error = 248,  // 0x000000F8
            HardwareAdjust_GainLow = 565,  // 0x00000235
            HardwareAdjust_GainHigh = 566,  // 0x00000236
            HardwareAdjust_CoilWindowLow = 571,  // 0x0000023B
            HardwareAdjust_SetDAC = 1128,  // 0x00000468
            HardwareAdjust_SwitchCoilCurrent = 780,  // 0x0000030C
            HardwareAdjust_CoilLow = 573,  // 0x0000023D
            HardwareAdjust_DefaultSelfcheck = 376,  // 0x00000178
        }
	}
}
