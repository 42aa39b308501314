/*
 * Supplies the nineteen display languages as an EnumItemsList, pairing positions 0 to 18 with
 * numeric codes and localized labels. The codes are repeated in a nested uint enum declared in the
 * same order. Label texts are written in each language's own script, several with the English name
 * in parentheses. The source file must therefore stay in an encoding that keeps those characters
 * intact.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class LanguageSelector_ENUM16
		: IEDDEnumerationListProvider
	{
		/// <summary>
		/// Builds a new list per call. The fixed order is neither alphabetical nor sorted by code,
		/// and position is separate from code: Swedish sits at position 9 with code 1263, while
		/// Turkish at position 10 has 33166.
		/// </summary>
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 32888, new LocalizedString("DeviceModelResources", "English", "cc03f10b-03be-8dde-df02-c8f1db501da8", "English", "-")),
				new EnumListItem(1, 32920, new LocalizedString("DeviceModelResources", "German", "d704e906-f9a6-ade2-e5f6-cd7e73501f9f", "Deutsch", "-")),
				new EnumListItem(2, 32917, new LocalizedString("DeviceModelResources", "French", "ca05eb00-f9a5-bad5-e6f8-c77e73501eac", "Français", "-")),
				new EnumListItem(3, 33083, new LocalizedString("DeviceModelResources", "Spanish", "c605f10b-03be-9be0-d904-c8f1db502baa", "Español", "-")),
				new EnumListItem(4, 32945, new LocalizedString("DeviceModelResources", "Italian", "c603f1f8-09be-91e4-d902-c8dfe15021ae", "Italiano", "-")),
				new EnumListItem(5, 32881, new LocalizedString("DeviceModelResources", "Dutch", "d9f9f0f6-ded4-bcd3-e095-5f7e73501caf", "Nederlands", "-")),
				new EnumListItem(6, 33027, new LocalizedString("DeviceModelResources", "Portuguese", "3d7e63fe-10c4-bbd5-d7e5-cef0e7c58f1f", "Portuguesa", "-")),
				new EnumListItem(7, 33026, new LocalizedString("DeviceModelResources", "Polish", "d100fb00-f9af-b7dc-e109-c77e735028a9", "Polski", "-")),
				new EnumListItem(8, 33062, new LocalizedString("DeviceModelResources", "Russian", "d80af1f8-09be-9ae5-eb09-c8dfe1502aaf", "русский язык (Russian)", "-")),
				new EnumListItem(9, 1263, new LocalizedString("DeviceModelResources", "Swedish", "cafaf10b-03be-9be7-ddf9-c8f1db502bb1", "Svenska", "-")),
				new EnumListItem(10, 33166, new LocalizedString("DeviceModelResources", "Turkish", "d702f10b-03be-9ce5-ea01-c8f1db502caf", "Türkçe", "no description available")),
				new EnumListItem(11, 32824, new LocalizedString("DeviceModelResources", "Chinese", "ce05ed0b-00be-8bd8-e104-c4f1d8501ba2", "中文 (Chinese)", "-")),
				new EnumListItem(12, 32946, new LocalizedString("DeviceModelResources", "Japanese", "d5f7f6fc-0ec4-a7ba-d906-c0ecd8c3879b", "日本語 (Japanese)", "-")),
				new EnumListItem(13, 32948, new LocalizedString("DeviceModelResources", "Korean", "d7fbe906-f9aa-b7e2-ddf6-cd7e735023a9", "한국어 (Korean)", "-")),
				new EnumListItem(14, 32805, new LocalizedString("DeviceModelResources", "Arabic", "c6f8f1fa-f9a0-bad1-dafe-c27e735019ac", "الْعَرَبيّة (Arabic)", "-")),
				new EnumListItem(15, 33155, new LocalizedString("DeviceModelResources", "Indonesian", "336765fc-0ec8-a9de-d7de-cde2e2be861c", "Bahasa Indonesia", "-")),
				new EnumListItem(16, 33103, new LocalizedString("DeviceModelResources", "Thai", "c600e7eb-03c0-b170-7895-5f7e73502ca2", "ภาษาไทย (Thai)", "-")),
				new EnumListItem(17, 33120, new LocalizedString("DeviceModelResources", "Vietnamese", "307e5cf8-08c4-bbd5-d7eb-c8e3e7be8f11", "tiếng Việt (Vietnamese)", "-")),
				new EnumListItem(18, 32842, new LocalizedString("DeviceModelResources", "Czech", "caf9f0f6-ddd9-add3-e095-5f7e73501bb4", "čeština (Czech)", "-")),
			}
			);
			return myEnumList;
		}

        /// <summary>
        /// Members follow the list's position order and match its keys by name, so
        /// LanguageSelector_Czech = 32842 is the entry at position 18. Every code is unique within
        /// this list.
        /// </summary>
        public enum LanguageSelector_ENUM16_List : uint
        {
            LanguageSelector_English = 32888,  // 0x00008078
            LanguageSelector_German = 32920,  // 0x00008098
            LanguageSelector_French = 32917,  // 0x00008095
            LanguageSelector_Spanish = 33083,  // 0x0000813B
            LanguageSelector_Italian = 32945,  // 0x000080B1
            LanguageSelector_Dutch = 32881,  // 0x00008071
            LanguageSelector_Portuguese = 33027,  // 0x00008103
            LanguageSelector_Polish = 33026,  // 0x00008102
            LanguageSelector_Russian = 33062,  // 0x00008126
            /// <summary>
            /// Must stay equal to the Swedish entry's code, 1263. The enum and the list are not
            /// linked, so the compiler would not catch a mismatch.
            /// </summary>
            LanguageSelector_Swedish = 1263,  // 0x000004EF
            /// <summary>
            /// The Turkish entry's description text is 'no description available' where the other
            /// languages use '-'; the enum carries only the code 33166.
            /// </summary>
            LanguageSelector_Turkish = 33166,  // 0x0000818E
            LanguageSelector_Chinese = 32824,  // 0x00008038
            LanguageSelector_Japanese = 32946,  // 0x000080B2
            LanguageSelector_Korean = 32948,  // 0x000080B4
            LanguageSelector_Arabic = 32805,  // 0x00008025
            LanguageSelector_Indonesian = 33155,  // 0x00008183
            LanguageSelector_Thai = 33103,  // 0x0000814F
            LanguageSelector_Vietnamese = 33120,  // 0x00008160
            LanguageSelector_Czech = 32842,  // 0x0000804A
        }
	}
}
