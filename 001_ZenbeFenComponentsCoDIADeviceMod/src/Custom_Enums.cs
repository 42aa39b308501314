/*
 * Supplies the fixed choice lists for enumerated device parameters. Each class returns from
 * GetList a newly built EnumItemsList whose items pair a running position with a device code and a
 * localized display text. Each class also carries a nested uint enum that repeats the same codes
 * under symbolic names, so a raw code can be cast to a named member. Nothing is cached or shared
 * between the classes, and nothing in the code ties a list to its enum except that their code
 * values match by hand.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    #region properties

    /// <summary>
    /// Five categories whose codes (163, 162, 192, 191, 1337) are neither contiguous nor in list
    /// order, so an entry must be found by its code, not by its position.
    /// </summary>
    public class DiagEventCategory_ENUM16 : IEDDEnumerationListProvider
    {
        /// <summary>
        /// Builds a new list on every call. The first EnumListItem argument is the position, 0 to
        /// 4, and the second is the code, which matches a member of the nested enum below.
        /// </summary>
        public EnumItemsList GetList()
        {
            // Each LocalizedString gets the resource set, a resource key, an identifier, a display
            // text, a description and an empty argument array. Failure and FunctionCheck reappear
            // in EventCategory_ENUM8 under the same keys but with other identifiers and other
            // codes.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                163, new LocalizedString("DeviceModelResources", "Failure", "513e710a-e9e1-8fd1-fc0a-b7ddb9c3a8de", "Failure (F)",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                162, new LocalizedString("DeviceModelResources", "FunctionCheck", "4b3a4f72-4c4c-f6c8-f2f6-98f3e1c5b3db", "Function check (C)",
                "no description available", new object[0])),
                new EnumListItem(
                2,
                192, new LocalizedString("DeviceModelResources", "EventOutOfSpecification", "a580f0d8-c5cd-6063-c7b1-a5c195af1a2b", "Out of specification (S)",
                "no description available", new object[0])),
                new EnumListItem(
                3,
                191, new LocalizedString("DeviceModelResources", "MaintenanceRequired", "9b92d978-6547-fd35-6a60-263247371a3b", "Maintenance required (M)",
                "no description available", new object[0])),
                new EnumListItem(
                4,
                1337, new LocalizedString("DeviceModelResources", "NoEffect", "41306b58-6135-010f-4e6f-2ce5e2d4a8ec", "No effect (N)",
                "no description available", new object[0])) });
            // Because the list is rebuilt per call, a caller that changes the returned list does
            // not affect what later calls return.
            return enumit;
        }

        /// <summary>
        /// With underlying type uint, a raw code casts straight to a member. A code outside the
        /// five listed values still casts without error but has no member name.
        /// </summary>
        public enum DiagEventCategory_ENUM16_List : uint 
        {
            DiagEventCategory_EventFailure = 163,
            DiagEventCategory_EventCheck = 162,
            DiagEventCategory_EventOutOfSpecification = 192,
            DiagEventCategory_EventMaintenance = 191,
            /// <summary>
            /// Although the member is named not categorized, the list shows code 1337 as "No effect
            /// (N)". Only the shared value links the two.
            /// </summary>
            DiagEventCategory_EventNotCategorized = 1337,
        }
    }

    /// <summary>
    /// Choices are Off (33004) or one of three flow quantities. The flow codes 33122, 32961 and
    /// 33093 are the same codes the display input selectors below use for the same texts.
    /// </summary>
    public class DirectionCheckSelector_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Four entries at positions 0 to 3. For example, "Mass flow" is position 2 but code
            // 32961, and 32961 is the value of DirectionCheckSelector_MassFlow.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                33004, new LocalizedString("DeviceModelResources", "Off", "d7f30ef8-f3e0-8ccb-c7fb-bc62665545a1", "Off",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "47608366-6030-fe51-5dfa-9cced5cca4f7", "Volume flow",
                "no description available", new object[0])),
                new EnumListItem(
                2,
                32961, new LocalizedString("DeviceModelResources", "MassFlow", "4b3a7a68-69db-99df-be02-c5d9c5a2a615", "Mass flow",
                "no description available", new object[0])),
                new EnumListItem(
                3,
                33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "b499bdd7-e161-ef26-5c67-30263b08277e", "Corrected volume flow",
                "no description available", new object[0])) });
            return enumit;
        }

        /// <summary>
        /// Members are listed in the same order as the list entries, but only their values have to
        /// agree with it.
        /// </summary>
        public enum DirectionCheckSelector_ENUM16_List : uint 
        {
            DirectionCheckSelector_Off = 33004,
            DirectionCheckSelector_VolumeFlow = 33122,
            DirectionCheckSelector_MassFlow = 32961,
            /// <summary>
            /// The StdVolumeFlow member carries code 33093, which the list shows under the
            /// CorrectedVolumeFlow key as "Corrected volume flow".
            /// </summary>
            DirectionCheckSelector_StdVolumeFlow = 33093,
        }
    }

    /// <summary>
    /// One-entry list whose only choice is None with code 32989, the same code the None entries of
    /// both display input selectors use.
    /// </summary>
    public class DisplayedFixInputSelector_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // The description argument here is "-" instead of the "no description available" text
            // used by most entries.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                32989, new LocalizedString("DeviceModelResources", "None", "daf2eb1e-0ae2-88bb-fae9-bedec4cca10a", "None",
                "-", new object[0])) });
            return enumit;
        }

        /// <summary>
        /// One member, so every valid code for this parameter is 32989.
        /// </summary>
        public enum DisplayedFixInputSelector_ENUM16_List : uint 
        {
            DisplayedFixInputSelector_None = 32989,
        }
    }

    /// <summary>
    /// Thirteen entries with the same set of codes as DisplayInputSelector_ENUM16. The difference
    /// is that None (32989) is the last entry, at position 12, instead of the first.
    /// </summary>
    public class DisplayInputSelectorWithoutNone_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Positions are shifted by one against DisplayInputSelector_ENUM16. Volume flow is
            // position 0 here and position 1 there, while its code 33122 is the same, so only
            // codes carry over between the two lists.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "c5c95764-5359-404d-2c64-2b5633080a87", "Volume flow",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                32961, new LocalizedString("DeviceModelResources", "MassFlow", "542b5e8d-5e49-164f-4968-054d3511b522", "Mass flow",
                "no description available", new object[0])),
                new EnumListItem(
                2,
                33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "9ac8c3f7-aabe-7bcf-b2d1-6490a4893b78", "Corrected volume flow",
                "no description available", new object[0])),
                new EnumListItem(
                3,
                708, new LocalizedString("DeviceModelResources", "FlowVelocity", "c4aabaf3-cac6-3262-4f54-054d350a1783", "Flow velocity",
                "no description available", new object[0])),
                new EnumListItem(
                4,
                1132, new LocalizedString("DeviceModelResources", "Conductivity", "b9c3cbfb-c4d9-3262-4f54-025034f33980", "Conductivity",
                "no description available", new object[0])),
                new EnumListItem(
                5,
                1407, new LocalizedString("DeviceModelResources", "CorrectedConductivity", "3d27293f-322a-f23c-a7cd-99a87d68a8ee", "Corrected conductivity",
                "no description available", new object[0])),
                new EnumListItem(
                6,
                33101, new LocalizedString("DeviceModelResources", "Temperature", "c5bfd6e4-5b5f-3b53-3549-244e36062c7d", "Temperature",
                "-", new object[0])),
                new EnumListItem(
                7,
                1042, new LocalizedString("DeviceModelResources", "ElectronicTemperature", "273c2f5f-fb34-0737-04cc-9bbf946776ed", "Electronic temperature",
                "no description available", new object[0])),
                new EnumListItem(
                8,
                33436, new LocalizedString("DeviceModelResources", "TotalizerX_1", "abcbc00b-a4bb-2b44-3761-1e353515258f", "Totalizer 1",
                "no description available", new object[0])),
                new EnumListItem(
                9,
                33435, new LocalizedString("DeviceModelResources", "TotalizerX_2", "abcbc00b-a4bb-2d44-3761-1e353515258f", "Totalizer 2",
                "no description available", new object[0])),
                new EnumListItem(
                10,
                33434, new LocalizedString("DeviceModelResources", "TotalizerX_3", "abcbc00b-a4bb-2f44-3761-1e353515258f", "Totalizer 3",
                "no description available", new object[0])),
                new EnumListItem(
                11,
                33464, new LocalizedString("DeviceModelResources", "CurrentOutputXY_1", "b8b8d4e1-abd3-ad94-a0ae-849f3a053c93", "Current output 1",
                "no description available", new object[0])),
                new EnumListItem(
                12,
                32989, new LocalizedString("DeviceModelResources", "None", "4644408d-554f-c8ed-d5f4-bee0c59ac31d", "None",
                "-", new object[0])) });
            // Each call returns a fresh thirteen-item list.
            return enumit;
        }

        /// <summary>
        /// Thirteen members, one for each list entry, declared in list order.
        /// </summary>
        public enum DisplayInputSelectorWithoutNone_ENUM16_List : uint 
        {
            DisplayInputSelectorWithoutNone_VolumeFlow = 33122,
            DisplayInputSelectorWithoutNone_MassFlow = 32961,
            DisplayInputSelectorWithoutNone_StdVolumeFlow = 33093,
            /// <summary>
            /// The codes in this enum are not sorted. Values as small as 708 sit among five-digit
            /// codes, so no range check on the codes is possible.
            /// </summary>
            DisplayInputSelectorWithoutNone_FlowVelocity = 708,
            DisplayInputSelectorWithoutNone_Conductivity = 1132,
            DisplayInputSelectorWithoutNone_CorrectedConductivity = 1407,
            DisplayInputSelectorWithoutNone_Temperature = 33101,
            DisplayInputSelectorWithoutNone_ElectronicsTemperature = 1042,
            /// <summary>
            /// Totalizer codes fall as the totalizer number rises: 33436 for totalizer 1, 33435 for
            /// 2 and 33434 for 3.
            /// </summary>
            DisplayInputSelectorWithoutNone_Totalizer1Val = 33436,
            DisplayInputSelectorWithoutNone_Totalizer2Val = 33435,
            DisplayInputSelectorWithoutNone_Totalizer3Val = 33434,
            DisplayInputSelectorWithoutNone_CurrentOut1Val = 33464,
            /// <summary>
            /// None is declared last, matching its position 12 in the list above.
            /// </summary>
            DisplayInputSelectorWithoutNone_None = 32989,
        }
    }

    /// <summary>
    /// Thirteen display choices with None first at position 0. The remaining twelve follow in the
    /// same order as in DisplayInputSelectorWithoutNone_ENUM16.
    /// </summary>
    public class DisplayInputSelector_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Keys match those of the other display selector, but every identifier argument
            // differs. For example, VolumeFlow has one identifier here and another in that list.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                32989, new LocalizedString("DeviceModelResources", "None", "e0ecd619-ecdf-b2c7-f6f3-b57b664c54ae", "None",
                "-", new object[0])),
                new EnumListItem(
                1,
                33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "565a445f-575f-38de-cdf1-bff2c5a2c31b", "Volume flow",
                "no description available", new object[0])),
                new EnumListItem(
                2,
                32961, new LocalizedString("DeviceModelResources", "MassFlow", "4d5c4d0b-f1ed-99e5-f6fc-afc8c7bfc7f4", "Mass flow",
                "no description available", new object[0])),
                new EnumListItem(
                3,
                33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "90cbc590-4834-374b-6149-252e48293154", "Corrected volume flow",
                "no description available", new object[0])),
                new EnumListItem(
                4,
                708, new LocalizedString("DeviceModelResources", "FlowVelocity", "4d5c466c-535e-1942-5d69-2de4dac5b3f4", "Flow velocity",
                "no description available", new object[0])),
                new EnumListItem(
                5,
                1132, new LocalizedString("DeviceModelResources", "Conductivity", "505b308e-5053-3253-6563-40e4dac5b3f1", "Conductivity",
                "no description available", new object[0])),
                new EnumListItem(
                6,
                1407, new LocalizedString("DeviceModelResources", "CorrectedConductivity", "a8a4a4fd-bed6-95b0-a8d0-90a5b41e2d89", "Corrected conductivity",
                "no description available", new object[0])),
                new EnumListItem(
                7,
                33101, new LocalizedString("DeviceModelResources", "Temperature", "4e5d4281-4d5f-2e5e-4ef9-c5edcbaba814", "Temperature",
                "-", new object[0])),
                new EnumListItem(
                8,
                1042, new LocalizedString("DeviceModelResources", "ElectronicTemperature", "bfbba3cb-bdc0-aab6-c89a-9ab9af7a2c8b", "Electronic temperature",
                "no description available", new object[0])),
                new EnumListItem(
                9,
                33436, new LocalizedString("DeviceModelResources", "TotalizerX_1", "355c517a-5f45-3a48-7443-22ddbcadc00e", "Totalizer 1",
                "no description available", new object[0])),
                new EnumListItem(
                10,
                33435, new LocalizedString("DeviceModelResources", "TotalizerX_2", "355c517a-5f45-3a48-7443-22dfbcadc00e", "Totalizer 2",
                "no description available", new object[0])),
                new EnumListItem(
                11,
                33434, new LocalizedString("DeviceModelResources", "TotalizerX_3", "355c517a-5f45-3a48-7443-22e1bcadc00e", "Totalizer 3",
                "no description available", new object[0])),
                new EnumListItem(
                12,
                33464, new LocalizedString("DeviceModelResources", "CurrentOutputXY_1", "9f614191-6352-275c-4b4a-3a600d170e74", "Current output 1",
                "no description available", new object[0])) });
            // A fresh list is returned on each call, as in the other providers.
            return enumit;
        }

        /// <summary>
        /// Members mirror the list order, with None first at value 32989.
        /// </summary>
        public enum DisplayInputSelector_ENUM16_List : uint 
        {
            DisplayInputSelector_None = 32989,
            DisplayInputSelector_VolumeFlow = 33122,
            DisplayInputSelector_MassFlow = 32961,
            DisplayInputSelector_StdVolumeFlow = 33093,
            DisplayInputSelector_FlowVelocity = 708,
            DisplayInputSelector_Conductivity = 1132,
            DisplayInputSelector_CorrectedConductivity = 1407,
            DisplayInputSelector_Temperature = 33101,
            DisplayInputSelector_ElectronicsTemperature = 1042,
            /// <summary>
            /// Same descending totalizer codes as the other selector, so a stored totalizer code
            /// means the same totalizer in both enums.
            /// </summary>
            DisplayInputSelector_Totalizer1Val = 33436,
            DisplayInputSelector_Totalizer2Val = 33435,
            DisplayInputSelector_Totalizer3Val = 33434,
            DisplayInputSelector_CurrentOut1Val = 33464,
        }
    }

    /// <summary>
    /// Four status codes that fit in one byte: 128, 192, 64 and 0. Arithmetically, 192 is 128 plus
    /// 64. Code 0 is Bad, so a zero status byte maps to the Bad entry.
    /// </summary>
    public class DVStatus_ENUM8 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Positions do not follow code order. "Good" is position 1 with code 192, and "Bad" is
            // position 3 with code 0.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                128, new LocalizedString("DeviceModelResources", "ManualFixed", "d6e1e807-17e0-91d1-c711-c4e0ab524584", "Manual/Fixed",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                192, new LocalizedString("DeviceModelResources", "GoodLangNeutral", "d6cefc14-10b9-8cef-ce14-bbdf60303c8e", "Good",
                "no description available", new object[0])),
                new EnumListItem(
                2,
                64, new LocalizedString("DeviceModelResources", "PoorAccuracy", "d5fbfaf5-18da-a5b4-e508-a1e4c5c1b880", "Poor accuracy",
                "no description available", new object[0])),
                new EnumListItem(
                3,
                0, new LocalizedString("DeviceModelResources", "Bad", "72829ba5-a86b-2565-7791-2d7065e8cc1f", "Bad",
                "no description available", new object[0])) });
            return enumit;
        }

        /// <summary>
        /// Because the enum is uint-backed, a byte status read from the device widens to it without
        /// loss before the cast.
        /// </summary>
        public enum DVStatus_ENUM8_List : uint 
        {
            DVStatus_ManualFixed = 128,
            DVStatus_DvGood = 192,
            DVStatus_PoorAccuracy = 64,
            /// <summary>
            /// Zero value, so default(DVStatus_ENUM8_List) equals DVStatus_Bad.
            /// </summary>
            DVStatus_Bad = 0,
        }
    }

    /// <summary>
    /// Two-entry polarity choice with consecutive codes: 497 for positive and 498 for negative.
    /// </summary>
    public class ECCPolarity_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Positive is position 0 with code 497, and Negative is position 1 with code 498.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                497, new LocalizedString("DeviceModelResources", "Positive", "b3efe301-1bde-cbe6-e8e7-5a826a5e2385", "Positive",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                498, new LocalizedString("DeviceModelResources", "Negative", "b3efe1f6-0fd6-cbe6-e8e5-5076625e2385", "Negative",
                "no description available", new object[0])) });
            return enumit;
        }

        /// <summary>
        /// Any uint other than 497 or 498, including the default 0, casts to an unnamed value of
        /// this enum.
        /// </summary>
        public enum ECCPolarity_ENUM16_List : uint 
        {
            ECCPolarity_Positive = 497,
            ECCPolarity_Negative = 498,
        }
    }

    /// <summary>
    /// Disable is 32852 and Enable is 32887, not 0 and 1. A boolean converted to 0 or 1 therefore
    /// matches neither member, and neither does default(EnableDisable_ENUM16_List).
    /// </summary>
    public class EnableDisable_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Disable comes first at position 0 and Enable second at position 1.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                32852, new LocalizedString("DeviceModelResources", "Disable", "ccf2ebb8-08f2-a5c8-ebfc-4a536a5d468f", "Disable",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                32887, new LocalizedString("DeviceModelResources", "Enable", "c5ecd1e2-00e1-b0cb-7f97-4a546f4b4799", "Enable",
                "no description available", new object[0])) });
            return enumit;
        }

        /// <summary>
        /// Both members must keep the values that GetList assigns to the matching texts.
        /// </summary>
        public enum EnableDisable_ENUM16_List : uint 
        {
            EnableDisable_Disable = 32852,
            EnableDisable_Enable = 32887,
        }
    }

    /// <summary>
    /// Three actions: Cancel (32823) at position 0, then empty-pipe adjust (477) and full-pipe
    /// adjust (476), whose codes run opposite to their positions.
    /// </summary>
    public class EPDAdjustControl_ENUM16 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Cancel uses a five-digit code, while both adjust actions use three-digit codes next
            // to each other.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                32823, new LocalizedString("DeviceModelResources", "Cancel", "ade8f612-08c3-87e1-e40c-c97e6d490a71", "Cancel",
                "no description available", new object[0])),
                new EnumListItem(
                1,
                477, new LocalizedString("DeviceModelResources", "EmptyPipeAdjust", "e2106c86-9173-c646-6271-df474234f249", "Empty pipe adjust",
                "no description available", new object[0])),
                new EnumListItem(
                2,
                476, new LocalizedString("DeviceModelResources", "FullPipeAdjust", "c941737e-653a-0049-284c-2c5e563180bf", "Full pipe adjust",
                "no description available", new object[0])) });
            return enumit;
        }

        /// <summary>
        /// Member values repeat the list codes, so a stored 476 casts to
        /// EPDAdjustControl_EPDFullPipeAdjust.
        /// </summary>
        public enum EPDAdjustControl_ENUM16_List : uint 
        {
            EPDAdjustControl_Cancel = 32823,
            EPDAdjustControl_EPDEmptyPipeAdjust = 477,
            EPDAdjustControl_EPDFullPipeAdjust = 476,
        }
    }

    /// <summary>
    /// Only list here that gives each entry an image. Every EnumListItem also gets a LocalizedImage
    /// from the ImageResources set. Codes are 0 and the six powers of two from 1 to 32, each a
    /// distinct single bit within a byte.
    /// </summary>
    public class EventCategory_ENUM8 : IEDDEnumerationListProvider
    {
        public EnumItemsList GetList()
        {
            // Position and code diverge at positions 3 and 4. "Out of specification" is position 3
            // with code 8, and "Maintenance required" is position 4 with code 4.
            var enumit = new EnumItemsList(new IEnumListItem[] {
                new EnumListItem(
                0,
                0, new LocalizedString("DeviceModelResources", "OK_UpperCase", "2005d8f6-09c0-95d2-da1c-bab9e992bc19", "OK",
                                                           "no description available", new object[0]),
                                                           new LocalizedImage("ImageResources", "ok.gif")),
                new EnumListItem(
                1,
                1, new LocalizedString("DeviceModelResources", "Failure", "b2f6d3fd-1fe3-afd2-cb0d-b3c0ecc1c0a5", "Failure (F)",
                                                          "no description available", new object[0]),
                                                          new LocalizedImage("ImageResources", "FMCS_failure.gif")),
                new EnumListItem(
                2,
                2, new LocalizedString("DeviceModelResources", "FunctionCheck", "15613bf4-15d0-90e8-f30f-bebde6bd9e0e", "Function check (C)",
                                                        "no description available", new object[0]),
                                                        new LocalizedImage("ImageResources", "FMCS_check.gif")),
                new EnumListItem(
                3,
                8, new LocalizedString("DeviceModelResources", "EventOutOfSpecification", "8ee2a48f-e98b-9db6-a7f8-250d41044074", "Out of specification (S)",
                                                                   "no description available", new object[0]),
                                                                   new LocalizedImage("ImageResources", "FMCS_outofspec.gif")),
                new EnumListItem(
                4,
                4, new LocalizedString("DeviceModelResources", "MaintenanceRequired", "2e5c4261-8c3a-1e27-5980-251d37162914", "Maintenance required (M)",
                                                            "no description available", new object[0]),
                                                            new LocalizedImage("ImageResources", "FMCS_maintenance.gif")),
                new EnumListItem(
                5,
                16, new LocalizedString("DeviceModelResources", "Offline", "bbfbd0fd-13df-afd2-d412-b0c0e0bdc0a5", "Offline",
                                                      "no description available", new object[0]),
                                                      new LocalizedImage("ImageResources", "FMCS_Offline_gray.png")),
                new EnumListItem(
                6,
                32, new LocalizedString("DeviceModelResources", "NotCategorized", "2a792236-7f4b-174a-6787-2e3441b3baf3", "Not categorized ",
                                                               "no description available", new object[0]),
                                                               new LocalizedImage("ImageResources", "FMCS_notcategorized.gif")) });
            // Seven entries, at positions 0 to 6.
            return enumit;
        }

        /// <summary>
        /// Members follow list order, so OutOfSpecification (8) is declared before Maintenance (4).
        /// Lookups have to rely on values, not on declaration order.
        /// </summary>
        public enum EventCategory_ENUM8_List : uint 
        {
            /// <summary>
            /// Value 0 makes EventNone the default of this enum, and it pairs with the "OK" entry.
            /// </summary>
            EventCategory_EventNone = 0,
            /// <summary>
            /// Failure is code 1 here but 163 in DiagEventCategory_ENUM16, so a value from one
            /// category enum cannot be cast to the other.
            /// </summary>
            EventCategory_EventFailure = 1,
            EventCategory_EventCheck = 2,
            EventCategory_EventOutOfSpecification = 8,
            EventCategory_EventMaintenance = 4,
            /// <summary>
            /// Offline (16) has no counterpart in DiagEventCategory_ENUM16, whose list has five
            /// entries against seven here.
            /// </summary>
            EventCategory_EventOffline = 16,
            /// <summary>
            /// Highest code, 32, belongs to the last list entry at position 6.
            /// </summary>
            EventCategory_EventNotCategorized = 32,
        }
    }
    #endregion
}
