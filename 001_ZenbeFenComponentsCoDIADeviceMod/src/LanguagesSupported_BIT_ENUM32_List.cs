/*
 * Supplies the framework with the languages the device can support, as a 32-bit bit set. GetList
 * returns one localized item per language, and the nested enum gives each of the same bit values a
 * name for code. A device value is the bitwise OR of the items whose bits are set, so several
 * languages can be supported at once. The list and the enum are two hand-kept copies of the same
 * numbers, and nothing in the code checks that they agree.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// This enumeration defines the set of languages supported in the device.
    /// </summary>
    public class LanguagesSupported_BIT_ENUM32 : IEDDBitEnumerationListProvider
    {
        /// <summary>
        /// Builds the list from literal values on each call, so it holds no state and returns the
        /// same 19 entries every time.
        /// </summary>
        public BitEnumItemsList GetList()
        {
            // In each item the first number is its position, 0 to 18 in this list, and the second
            // is its bit value, always a power of two. English is 1 (bit 0) and Italian is 256
            // (bit 8), so a device value of 1 + 256 = 257 has the English and Italian bits set and
            // no others.
            BitEnumItemsList list = new BitEnumItemsList(new IBitEnumListItem[]
            {
                new BitEnumListItem( 0, 1, new LocalizedString("DeviceModelResources", "English", "0a4a5e6b-705c-1235-f813-caf0e7caa1fd", "English", "no description available")),
                new BitEnumListItem( 1, 2, new LocalizedString("DeviceModelResources", "German", "f3616d72-5d5c-89ee-f313-c9f3e9bba0f8", "Deutsch", "no description available")),
                new BitEnumListItem( 2, 4, new LocalizedString("DeviceModelResources", "Arabic", "e77b4b5c-6d46-89ee-f313-c9f3e9bba0f8", "الْعَرَبيّة (Arabic)", "no description available")),
                new BitEnumListItem( 3, 8, new LocalizedString("DeviceModelResources", "Chinese", "08425a6f-6e58-0f32-f813-caf0e7caa1fd", "中文 (Chinese)", "no description available")),
                new BitEnumListItem( 4, 16, new LocalizedString("DeviceModelResources", "Czech", "23765163-03d2-abe9-f312-ccf5daba9bdc", "čeština (Czech)", "no description available")),
                new BitEnumListItem( 5, 32, new LocalizedString("DeviceModelResources", "Dutch", "1f806063-03d2-abe9-f312-ccf5daba9bdd", "Nederlands", "no description available")),
                new BitEnumListItem( 6, 64, new LocalizedString("DeviceModelResources", "French", "f17b5374-6150-89ee-f313-c9f3e9bba0f8", "Français", "no description available")),
                new BitEnumListItem( 7, 128, new LocalizedString("DeviceModelResources", "Indonesian", "236a5166-5253-0e52-5376-21604735ab0c", "Bahasa Indonesia", "no description available")),
                new BitEnumListItem( 8, 256, new LocalizedString("DeviceModelResources", "Italian", "0e545e65-704a-063b-f813-caf0e7caa1fd", "Italiano", "no description available")),
                new BitEnumListItem( 9, 512, new LocalizedString("DeviceModelResources", "Japanese", "1457435a-7946-1844-4a7d-caf1e4c8b0fe", "日本語 (Japanese)", "no description available")),
                new BitEnumListItem( 10, 1024, new LocalizedString("DeviceModelResources", "Korean", "fb756d62-5d5c-89ee-f313-c9f3e9bba0f8", "한국어 (Korean)", "no description available")),
                new BitEnumListItem( 11, 2048, new LocalizedString("DeviceModelResources", "Polish", "0675616a-8150-89ee-f313-c9f3e9bba0f8", "Polski", "no description available")),
                new BitEnumListItem( 12, 65536, new LocalizedString("DeviceModelResources", "Portuguese", "2a6b5f6b-6056-1e53-6c6f-235c592cab0c", "Portuguesa", "no description available")),
                new BitEnumListItem( 13, 8192, new LocalizedString("DeviceModelResources", "Russian", "175e717e-774a-063b-f813-caf0e7caa1fd", "русский язык (Russian)", "no description available")),
                new BitEnumListItem( 14, 16384, new LocalizedString("DeviceModelResources", "Spanish", "185a5a67-725c-1235-f813-caf0e7caa1fd", "Español", "no description available")),
                new BitEnumListItem( 15, 1048576, new LocalizedString("DeviceModelResources", "Swedish", "18616561-685c-1235-f813-caf0e7caa1fd", "Svenska", "no description available")),
                new BitEnumListItem( 16, 32768, new LocalizedString("DeviceModelResources", "Thai", "1b68e901-edf4-a6e9-f215-cee6d9b59002", "ภาษาไทย (Thai)", "no description available")),
                new BitEnumListItem( 17, 131072, new LocalizedString("DeviceModelResources", "Turkish", "19607075-6f5c-1235-f813-caf0e7caa1fd", "Türkçe", "no description available")),
                new BitEnumListItem( 18, 524288, new LocalizedString("DeviceModelResources", "Vietnamese", "3065526b-5f4a-0953-6569-1b5c592cab0c", "tiếng Việt (Vietnamese)", "no description available")),
            });
            
            return list;
        }

        /// <summary>
        /// Names the same bit values for code that tests a raw value. For example, (value &amp;
        /// (uint)LanguagesSupported_BIT_ENUM32_List.LanguagesSupported_GermanSupported) != 0 checks
        /// bit 1. The enum is nested, so code outside the class reaches it as
        /// LanguagesSupported_BIT_ENUM32.LanguagesSupported_BIT_ENUM32_List. Its uint base holds
        /// every value here, the largest being 1048576 (bit 20).
        /// </summary>
        public enum LanguagesSupported_BIT_ENUM32_List : uint
        {
            /// <summary>
            /// To add a language, give it an unused power of two and add that value both here and
            /// as a list item, because members and items are paired only by value.
            /// </summary>
            LanguagesSupported_EnglishSupported = 1,
            LanguagesSupported_GermanSupported = 2,
            LanguagesSupported_ArabicSupported = 4,
            LanguagesSupported_ChineseSupported = 8,
            LanguagesSupported_CzechSupported = 16,
            LanguagesSupported_DutchSupported = 32,
            LanguagesSupported_FrenchSupported = 64,
            LanguagesSupported_IndonesianSupported = 128,
            LanguagesSupported_ItalianSupported = 256,
            LanguagesSupported_JapaneseSupported = 512,
            LanguagesSupported_KoreanSupported = 1024,
            LanguagesSupported_PolishSupported = 2048,
            LanguagesSupported_PortugueseSupported = 65536,
            LanguagesSupported_RussianSupported = 8192,
            LanguagesSupported_SpanishSupported = 16384,
            LanguagesSupported_SwedishSupported = 1048576,
            LanguagesSupported_ThaiSupported = 32768,
            LanguagesSupported_TurkishSupported = 131072,
            LanguagesSupported_VietnameseSupported = 524288,
        }
    }
}
