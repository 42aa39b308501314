/*
 * Supplies fixed, localized choice lists for device parameters. Each class implements
 * IEDDEnumerationListProvider: its GetList builds an EnumItemsList from an array of EnumListItem
 * entries, and it nests a uint enum whose members carry the same numeric codes as those entries.
 * Each entry pairs a zero-based position with a numeric code and a LocalizedString from the
 * DeviceModelResources set. No class holds fields or takes input, so GetList may be called in any
 * order and builds a new list each time. Positions always run from 0 to n−1 in array order, but
 * the codes follow no common pattern: some lists are contiguous, others mix ranges, and code 33004
 * appears in three lists.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// Offers 28 mass-flow units: seven mass units (gram, kilogram, ton, ounce, pound, short ton,
	/// user mass), each given for second, minute, hour and day in that order. To add a unit, append
	/// an entry here and a member with the same code to MassFlow_ENUM16_List, so the two stay
	/// matched.
	/// </summary>
	public class MassFlow_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Each entry's first argument is its position (0 to 27) and its second is the code. The
	    /// codes cannot be worked out from the position: position 11 (t/d) has 1329, position 12
	    /// (oz/s) jumps to 1606, and position 16 (lb/s) drops back to 1330. A value must therefore
	    /// be matched through the entries' codes, not by arithmetic on an index.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        // The array order fixes the positions, so moving an entry changes the position of
	        // every entry after it, while its code stays the same.
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									1318,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Gram_per_Second",
	                            "3c2e727c-75ca-71e8-d50d-a9efcbd696e5", "g/s",
	                            "no description available")
	                    ),
								new EnumListItem(
									1,
									1319,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Gram_per_Minute",
	                            "44447e88-77ca-71e8-d50d-a9efcbd696d9", "g/min",
	                            "no description available")
	                    ),
								new EnumListItem(
									2,
									1320,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Gram_per_Hour",
	                            "53dc06fe-f3dd-8be3-d310-aff1c5aca6fc", "g/h",
	                            "no description available")
	                    ),
								new EnumListItem(
									3,
									1321,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Gram_per_Day",
	                            "d2e0f2e6-1fcc-97d5-e405-bcdeaac5b083", "g/d",
	                            "no description available")
	                    ),
								new EnumListItem(
									4,
									1322,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "kiloGram_per_Second", "38475263-7741-1d2f-4964-0d5933ce7e22", "kg/s",
	                            "no description available")
	                    ),
								new EnumListItem(
									5,
									1323,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "kiloGram_per_Minute", "3847525d-7b4c-232f-4e6f-135f34ce7e22", "kg/min",
	                            "no description available")
	                    ),
								new EnumListItem(
									6,
									1324,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "kiloGram_per_Hour",
	                            "364a585a-7b29-3042-5d0b-9ef0a9d1981d", "kg/h",
	                            "no description available")
	                    ),
								new EnumListItem(
									7,
									1325,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "kiloGram_per_Day",
	                            "473f6543-5246-27d8-e80e-a1c8d4c0a40f", "kg/d",
	                            "no description available")
	                    ),
								new EnumListItem(
									8,
									1326,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ton_per_Second",
	                            "44456604-0cbf-a6e1-e002-c0e6d2a49008", "t/s",
	                            "no description available")
	                    ),
								new EnumListItem(
									9,
									1327,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ton_per_Minute",
	                            "55516d05-0cbf-a6e1-e002-c0e6d29e8e17", "t/min", "no description available")
	                    ),
								new EnumListItem(
									10,
									1328,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ton_per_Hour",
	                            "e6d9f2f3-1cd9-96e3-e604-babce2c692ae", "t/h",
	                            "no description available")
	                    ),
								new EnumListItem(
									11,
									1329,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ton_per_Day",
	                            "eac6e70f-1bca-a7d8-f3f0-9fd5ec511ca0", "t/d", "no description available")
	                    ),
								new EnumListItem(
									12,
									1606,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ounce_per_Second",
	                            "24205c72-8a3e-f5c8-f604-b3d3d0c7af11", "oz/s", "no description available")
	                    ),
								new EnumListItem(
									13,
									1607,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ounce_per_Minute",
	                            "1e1e6b83-9645-f6c8-f604-b3d3d0c7af11", "oz/min", "no description available")
	                    ),
								new EnumListItem(
									14,
									1608,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ounce_per_Hour",
	                            "294c7b12-0cba-a7e7-e4fa-afded6c9a9e6", "oz/h", "no description available")
	                    ),
								new EnumListItem(
									15,
									1609,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Ounce_per_Day",
	                            "2fc80dfe-fbe0-a0dc-e6f4-c0d3e3b68e00", "oz/d", "no description available")
	                    ),
								new EnumListItem(
									16,
									1330,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Pound_per_Second",
	                            "24205c72-8a3e-f6c3-f716-bdd2d0c7af11", "lb/s", "no description available")
	                    ),
								new EnumListItem(
									17,
									1331,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Pound_per_Minute",
	                            "1e1e6b83-9645-f7c3-f716-bdd2d0c7af11", "lb/min", "no description available")
	                    ),
								new EnumListItem(
									18,
									1332,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Pound_per_Hour",
	                            "294c7b12-0cbb-a2e8-f605-aeded6c9a9e6", "lb/h", "no description available")
	                    ),
								new EnumListItem(
									19,
									1333,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Pound_per_Day",
	                            "2fc80dfe-fcda-a8e1-ec00-bfd3e3b68e00", "lb/d", "no description available")
	                    ),
								new EnumListItem(
									20,
									1334,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "ShortTon_per_Second", "46485263-7741-052e-4c67-223a44d2ab04", "STon/s",
	                            "no description available")
	                    ),
								new EnumListItem(
									21,
									1335,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "ShortTon_per_Minute", "4648525d-7b4c-0b2e-5172-284045d2ab04", "STon/min",
	                            "no description available")
	                    ),
								new EnumListItem(
									22,
									1336,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ShortTon_per_Hour",
	                            "364a585a-7b29-1841-480d-ced5e4b4a61e", "STon/h",
	                            "no description available")
	                    ),
								new EnumListItem(
									23,
									1337,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ShortTon_per_Day",
	                            "473f6543-5246-0fbf-ea14-d1d7c4cfa50f", "STon/d",
	                            "no description available")
	                    ),
								new EnumListItem(
									24,
									32770,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "UserMassFlow_per_Second", "abb4afdf-e951-dd37-4d7f-074f3e37d272", "User mass/s",
	                            "no description available")
	                    ),
								new EnumListItem(
									25,
									32771,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "UserMassFlow_per_Minute", "afbfb5e5-ea51-dd31-518a-0d553f37d26c", "User mass/min",
	                            "no description available")
	                    ),
								new EnumListItem(
									26,
									32772,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "UserMassFlow_per_Hour", "a0406683-584a-0737-478a-10422921f293", "User mass/h",
	                            "no description available")
	                    ),
								new EnumListItem(
									27,
									32773,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "UserMassFlow_per_Day", "42526656-7e4d-0f1b-4a83-0a252c2c0af8", "User mass/d",
	                            "no description available")
	                    )
	                });
	        // The array and list are built again on every call, so callers never share one
	        // instance and no state carries over between calls.
	        return enumList;
	    }

	    /// <summary>
	    /// Each member's value equals the code of one GetList entry, so casting an entry's code to
	    /// this enum gives its name. For example, 1324 gives MassFlow_kiloGram_per_Hour, the entry
	    /// at position 6. The values are not ascending in declaration order: the ounce members come
	    /// before the pound members but have higher codes.
	    /// </summary>
	    public enum MassFlow_ENUM16_List : uint
	    {
			/// <summary>
			/// The gram, kilogram and ton groups fill codes 1318 to 1329 without gaps, one code per
			/// unit and time base.
			/// </summary>
			MassFlow_Gram_per_Second = 1318,
			MassFlow_Gram_per_Minute = 1319,
			MassFlow_Gram_per_Hour = 1320,
			MassFlow_Gram_per_Day = 1321,
			MassFlow_kiloGram_per_Second = 1322,
			MassFlow_kiloGram_per_Minute = 1323,
			MassFlow_kiloGram_per_Hour = 1324,
			MassFlow_kiloGram_per_Day = 1325,
			MassFlow_Ton_per_Second = 1326,
			MassFlow_Ton_per_Minute = 1327,
			MassFlow_Ton_per_Hour = 1328,
			MassFlow_Ton_per_Day = 1329,
			/// <summary>
			/// The ounce codes 1606 to 1609 lie outside the 1318 to 1337 run used by the other
			/// non-user units. They still sit between ton and pound here, matching their positions
			/// 12 to 15 in GetList.
			/// </summary>
			MassFlow_Ounce_per_Second = 1606,
			MassFlow_Ounce_per_Minute = 1607,
			MassFlow_Ounce_per_Hour = 1608,
			MassFlow_Ounce_per_Day = 1609,
			/// <summary>
			/// The pound codes 1330 to 1333 continue directly from the ton codes, even though the
			/// ounce group is declared between them.
			/// </summary>
			MassFlow_Pound_per_Second = 1330,
			MassFlow_Pound_per_Minute = 1331,
			MassFlow_Pound_per_Hour = 1332,
			MassFlow_Pound_per_Day = 1333,
			/// <summary>
			/// The short-ton codes 1334 to 1337 close the 1318 to 1337 run.
			/// </summary>
			MassFlow_ShortTon_per_Second = 1334,
			MassFlow_ShortTon_per_Minute = 1335,
			MassFlow_ShortTon_per_Hour = 1336,
			MassFlow_ShortTon_per_Day = 1337,
			/// <summary>
			/// The user mass-flow codes 32770 to 32773 form a separate high range and match
			/// positions 24 to 27 in GetList.
			/// </summary>
			MassFlow_UserMassFlow_per_Second = 32770,
			MassFlow_UserMassFlow_per_Minute = 32771,
			MassFlow_UserMassFlow_per_Hour = 32772,
			MassFlow_UserMassFlow_per_Day = 32773,
	    }
	}

	/// <summary>
	/// Offers two choices. Position 0 has code 33004 and the text Off, and position 1 has code
	/// 33122 and the text On.
	/// </summary>
	public class MeasVarMonitoringSelector_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Builds the two-entry list afresh on each call, with positions 0 and 1 in array order.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									33004,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off",
	                            "dddceb17-f1ed-b0bc-ed08-bcc7d5bf2f92", "Off", "no description available")
	                    ),
								new EnumListItem(
									1,
									33122,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "On",
	                            "553c3b85-f1ed-b0c3-f60e-d2e5d49f9b02", "On", "no description available")
	                    )
	                });
	        // Returns the newly built list; no instance is kept between calls.
	        return enumList;
	    }

	    /// <summary>
	    /// Only the codes link this enum to GetList. The member for 33122 is named VolumeFlow,
	    /// while the entry with that code shows the text On.
	    /// </summary>
	    public enum MeasVarMonitoringSelector_ENUM16_List : uint
	    {
			/// <summary>
			/// 33004 is also the code of OffOn_Off in OffOn_ENUM16 and of
			/// PFailsafeMode_ActualPFSValue. A raw 33004 therefore does not tell which of these
			/// lists it came from.
			/// </summary>
			MeasVarMonitoringSelector_Off = 33004,
			/// <summary>
			/// This On code, 33122, differs from the On code in OffOn_ENUM16, 33006. A check
			/// against 33006 will not match a value from this list.
			/// </summary>
			MeasVarMonitoringSelector_VolumeFlow = 33122,
	    }
	}

	/// <summary>
	/// Offers three message choices with codes 32901, 32902 and 32993. The first two are
	/// consecutive and the third is not, so the codes cannot be stepped through by adding one.
	/// </summary>
	public class MessageSelector_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Positions 0, 1 and 2 follow the array order Alarm, Alarm or warning, Warning. The code
	    /// sequence skips from 32902 to 32993 between positions 1 and 2.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									32901,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Alarm",
	                            "eac3faf6-fade-aeaa-e208-ccee60414aab", "Alarm", "no description available")
	                    ),
								new EnumListItem(
									1,
									32902,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "AlarmAndWarning",
	                            "565d1172-5120-124e-5379-3750bf74b402", "Alarm or warning",
	                            "no description available")
	                    ),
								new EnumListItem(
									2,
									32993,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Warning",
	                            "ead9ef08-f6da-bdd0-d5fd-bbf3ceaab813", "Warning", "no description available")
	                    )
	                });
	        // A new list is returned on every call.
	        return enumList;
	    }

	    /// <summary>
	    /// The member names (OnlyAlarm, AlarmAndWarning, OnlyWarning) differ from the resource keys
	    /// (Alarm, AlarmAndWarning, Warning). The codes are what tie each member to its entry.
	    /// </summary>
	    public enum MessageSelector_ENUM16_List : uint
	    {
			MessageSelector_OnlyAlarm = 32901,
			MessageSelector_AlarmAndWarning = 32902,
			/// <summary>
			/// 32993 belongs to the Warning entry at position 2, not to the next code after 32902.
			/// </summary>
			MessageSelector_OnlyWarning = 32993,
	    }
	}

	/// <summary>
	/// Offers the twelve months with contiguous codes 213 to 224 in calendar order. The code equals
	/// 213 plus the position, and the position is the calendar month number minus one. For example,
	/// June is month 6, position 5 and code 218.
	/// </summary>
	public class Months_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// The months are listed January to December, so that each position is the zero-based month
	    /// and each code rises by one per entry.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        // If an entry is reordered, the rule that code equals 213 plus position no longer
	        // holds, and any arithmetic a caller does on these codes would break with it.
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									213,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "January",
	                            "d3fb148f-7f6d-5179-74a4-646e4b5354af", "January", "no description available")
	                    ),
								new EnumListItem(
									1,
									214,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "February",
	                            "e4fefb02-f471-4576-8893-5d8860384b9c", "February", "no description available")
	                    ),
								new EnumListItem(
									2,
									215,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "March",
	                            "72899a8f-826d-5567-7b91-387073554e3a", "March", "no description available")
	                    ),
								new EnumListItem(
									3,
									216,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "April",
	                            "72899a8f-767c-556d-7f91-2c7f735b523a", "April", "no description available")
	                    ),
								new EnumListItem(
									4,
									217,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "May",
	                            "72899a8f-826d-5c63-6093-640f01f1e53a", "May", "no description available")
	                    ),
								new EnumListItem(
									5,
									218,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "June",
	                            "72899a8f-7f81-5169-727c-607d66f1e53a", "June", "no description available")
	                    ),
								new EnumListItem(
									6,
									219,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "July",
	                            "72899a8f-7f81-4f7d-727c-607b7af1e53a", "July", "no description available")
	                    ),
								new EnumListItem(
									7,
									220,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "August",
	                            "e6899a8f-7681-4a79-86a6-4a5076595bad", "August", "no description available")
	                    ),
								new EnumListItem(
									8,
									221,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "September",
	                            "e2fd00fc-ead6-c578-789f-4d747351399f", "September", "no description available")
	                    ),
								new EnumListItem(
									9,
									222,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "October",
	                            "d4ee0d8f-846f-5773-7597-5d6e50555aa9", "October", "no description available")
	                    ),
								new EnumListItem(
									10,
									223,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "November",
	                            "d7f6fcf4-f57b-5969-8094-5081604055b0", "November", "no description available")
	                    ),
								new EnumListItem(
									11,
									224,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "December",
	                            "d7f6fcf4-eb71-4669-8094-508160364b9d", "December", "no description available")
	                    )
	                });
	        // Returns the twelve-entry list, built again on each call.
	        return enumList;
	    }

	    /// <summary>
	    /// Converting a calendar month m (1 to 12) to a member is (Months_ENUM16_List)(212 + m).
	    /// For example, m = 12 gives 224, Months_December.
	    /// </summary>
	    public enum Months_ENUM16_List : uint
	    {
			/// <summary>
			/// 213 is the lowest code; a code below it or above 224 has no named member.
			/// </summary>
			Months_January = 213,
			Months_February = 214,
			Months_March = 215,
			Months_April = 216,
			Months_May = 217,
			Months_June = 218,
			Months_July = 219,
			Months_August = 220,
			Months_September = 221,
			Months_October = 222,
			Months_November = 223,
			Months_December = 224,
	    }
	}

	/// <summary>
	/// Offers No and Yes with codes 32979 and 33138. These entries pass "-" as their description
	/// instead of "no description available".
	/// </summary>
	public class NoYes_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// No is at position 0 and Yes at position 1. Only the position runs 0 and 1; the codes are
	    /// far apart.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									32979,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "No",
	                            "6394867e-a46b-3173-1332-ea0f01f2e525", "No", "-")
	                    ),
								new EnumListItem(
									1,
									33138,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Yes",
	                            "63948689-9a7f-425d-78a5-ea0f01f2e525", "Yes", "-")
	                    )
	                });
	        // Each call returns a newly built two-entry list.
	        return enumList;
	    }

	    /// <summary>
	    /// The codes do not form a 0/1 pair and are not adjacent, so they cannot be used as a
	    /// boolean by subtraction or bit tests. They must be compared with the named members.
	    /// </summary>
	    public enum NoYes_ENUM16_List : uint
	    {
			/// <summary>
			/// The code 32979 for No shares no numeric relation with 33004, the Off code used by
			/// other lists.
			/// </summary>
			NoYes_No = 32979,
			NoYes_Yes = 33138,
	    }
	}

	/// <summary>
	/// Offers Off (33004) and On (33006). It uses the same resource keys, identifier strings and
	/// texts as OffOn_ENUM8 but different codes.
	/// </summary>
	public class OffOn_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Off is at position 0 and On at position 1. The codes skip 33005.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									33004,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off",
	                            "4d8f867f-9b72-4253-7998-ea0f01f3dc32", "Off", "no description available")
	                    ),
								new EnumListItem(
									1,
									33006,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "On",
	                            "4d8f867f-a36b-3272-1332-ea0f01f3dc32", "On", "no description available")
	                    )
	                });
	        // A new list is returned on each call.
	        return enumList;
	    }

	    /// <summary>
	    /// A value from this enum cannot be used where OffOn_ENUM8_List is expected: Off is 33004
	    /// here and 0 there, and On is 33006 here and 1 there.
	    /// </summary>
	    public enum OffOn_ENUM16_List : uint
	    {
			/// <summary>
			/// 33004 matches the Off code in MeasVarMonitoringSelector_ENUM16 and the ActualValue
			/// code in PFailsafeMode_ENUM16.
			/// </summary>
			OffOn_Off = 33004,
			OffOn_On = 33006,
	    }
	}

	/// <summary>
	/// Offers the same Off and On texts and resource identifiers as OffOn_ENUM16, but with codes 0
	/// and 1 that equal their positions. Converting between the two lists needs an explicit mapping
	/// (0 to 33004, 1 to 33006), not a direct cast.
	/// </summary>
	public class OffOn_ENUM8 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// This is the only list here where every code equals its position, so the position and the
	    /// code can be used interchangeably for this list alone.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									0,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Off",
	                            "4d8f867f-9b72-4253-7998-ea0f01f3dc32", "Off", "no description available")
	                    ),
								new EnumListItem(
									1,
									1,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "On",
	                            "4d8f867f-a36b-3272-1332-ea0f01f3dc32", "On", "no description available")
	                    )
	                });
	        // Returns a new two-entry list on each call.
	        return enumList;
	    }

	    /// <summary>
	    /// This is the only enum here with a member valued 0. A default or zero-initialized
	    /// OffOn_ENUM8_List therefore reads as OffOn_Off, while a zeroed value of any other enum
	    /// here matches no member.
	    /// </summary>
	    public enum OffOn_ENUM8_List : uint
	    {
			OffOn_Off = 0,
			/// <summary>
			/// On is 1. A cast from any larger uint still compiles but yields no named member.
			/// </summary>
			OffOn_On = 1,
	    }
	}

	/// <summary>
	/// Offers six entries: Cancel (32823) first and Start (33158) last, with four output-related
	/// entries coded 1500, 1501, 1444 and 1445 between them.
	/// </summary>
	public class PerformVerification_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Positions follow the array order, not the code order. For example, position 1 has code
	    /// 1500 while position 3 has the lower code 1444, so sorting by code would reorder the
	    /// entries.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        // The output entries use low codes from their own ranges: 1500 and 1501 for the low
	        // and high values, and 1444 and 1445 for the frequency and pulse outputs.
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									32823,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Cancel",
	                            "c3d3fa0c-eed6-c1cc-bcfc-bcd3daca4bac", "Cancel", "no description available")
	                    ),
								new EnumListItem(
									1,
									1500,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "OutXLowValue_1", "38385b81-3414-2651-4562-1a17dabd9a22", "Output 1 low value",
	                            "no description available")
	                    ),
								new EnumListItem(
									2,
									1501,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "OutXHighValue_1", "3954675a-2621-272b-435e-25424af4aafb", "Output 1 high value",
	                            "no description available")
	                    ),
								new EnumListItem(
									3,
									1444,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "FrequencyOutput_1", "36458087-2226-2b4c-3a86-284f4e4c0a24", "Frequency output 1",
	                            "no description available")
	                    ),
								new EnumListItem(
									4,
									1445,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "PulseOutput_1", "13558382-3236-2a0b-ec01-adc0eacabe12", "Pulse output 1",
	                            "no description available")
	                    ),
								new EnumListItem(
									5,
									33158,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "Start",
	                            "c3e30efe-fde5-b4c0-edfc-c0e4755e4bac", "Start", "no description available")
	                    )
	                });
	        // A fresh list is built and returned on every call.
	        return enumList;
	    }

	    /// <summary>
	    /// The member names (Out1LowValue, Out1HighValue, Out1Frequency, Out1Pulse) differ from the
	    /// resource keys (OutXLowValue_1, OutXHighValue_1, FrequencyOutput_1, PulseOutput_1). Each
	    /// member is matched to its entry only through its code.
	    /// </summary>
	    public enum PerformVerification_ENUM16_List : uint
	    {
			/// <summary>
			/// Cancel is at position 0 and Start at position 5, so these two high codes sit at the
			/// ends of the list around the low output codes.
			/// </summary>
			PerformVerification_Cancel = 32823,
			PerformVerification_Out1LowValue = 1500,
			PerformVerification_Out1HighValue = 1501,
			PerformVerification_Out1Frequency = 1444,
			PerformVerification_Out1Pulse = 1445,
			PerformVerification_Start = 33158,
	    }
	}

	/// <summary>
	/// Offers two choices: Actual value with code 33004, and No pulses with code 33268. The first
	/// passes "-" as its description, and the second passes "no description available".
	/// </summary>
	public class PFailsafeMode_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Actual value is at position 0 and No pulses at position 1.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									33004,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ActualValue",
	                            "2a3f4d5a-57d2-9ce8-dcf6-8bb3d8de93fa", "Actual value", "-")
	                    ),
								new EnumListItem(
									1,
									33268,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "NoPulses",
	                            "daf2f9df-0bc1-a5df-eafc-bd5d70453299", "No pulses",
	                            "no description available")
	                    )
	                });
	        // Returns a new list on each call.
	        return enumList;
	    }

	    /// <summary>
	    /// 33004 is reused here for Actual value, the same number that means Off in OffOn_ENUM16
	    /// and MeasVarMonitoringSelector_ENUM16. Any code that handles raw values must know which
	    /// list a value belongs to.
	    /// </summary>
	    public enum PFailsafeMode_ENUM16_List : uint
	    {
			/// <summary>
			/// The member name ActualPFSValue differs from the resource key ActualValue; the shared
			/// code 33004 links them.
			/// </summary>
			PFailsafeMode_ActualPFSValue = 33004,
			PFailsafeMode_NoPulse = 33268,
	    }
	}

	/// <summary>
	/// Offers four flow-direction modes: Forward flow (33106), Forward/Reverse flow (33309),
	/// Reverse flow (32812) and Reverse flow compensation (33036). All four pass "-" as their
	/// description.
	/// </summary>
	public class PFMeasuringMode_ENUM16 : IEDDEnumerationListProvider
	{
	    /// <summary>
	    /// Positions 0 to 3 follow the array order. By code the order would be 32812, 33036, 33106,
	    /// 33309, so Reverse flow, at position 2, has the lowest code.
	    /// </summary>
	    public EnumItemsList GetList()
	    {
	        // Reordering these entries changes their positions but not their codes, so stored
	        // codes keep their meaning.
	        var enumList =
	            new EnumItemsList(
	                new IEnumListItem[]
	                {
								new EnumListItem(
									0,
									33106,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ForwardFlow",
	                            "49e6fb18-0cd4-97da-d219-b0e6c48e9de9", "Forward flow", "-")
	                    ),
								new EnumListItem(
									1,
									33309,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "ForwardReverseFlow", "365a827d-6741-0752-d219-b0e6c49a9bfc", "Forward/Reverse flow",
	                            "-")
	                    ),
								new EnumListItem(
									2,
									32812,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources", "ReverseFlow",
	                            "46f9fb18-0cd4-a3d0-d607-c1e7c57d8aeb", "Reverse flow", "-")
	                    ),
								new EnumListItem(
									3,
									33036,
	                        new global::CoDIA.Infrastructure.Localization.LocalizedString("DeviceModelResources",
	                            "ReverseFlowCompensation", "b9b7557b-8554-da47-3d89-1435391d0c61",
	                            "Reverse flow compensation", "-")
	                    )
	                });
	        // A new four-entry list is returned on every call.
	        return enumList;
	    }

	    /// <summary>
	    /// The member names differ from the texts: Standard is Forward flow, Symmetry is
	    /// Forward/Reverse flow, Backward is Reverse flow, and PulsatingFlow is Reverse flow
	    /// compensation. Only the codes tie each member to its entry.
	    /// </summary>
	    public enum PFMeasuringMode_ENUM16_List : uint
	    {
			PFMeasuringMode_Standard = 33106,
			PFMeasuringMode_Symmetry = 33309,
			/// <summary>
			/// 32812 is the lowest code in this enum, even though its entry is third in the list.
			/// </summary>
			PFMeasuringMode_Backward = 32812,
			PFMeasuringMode_PulsatingFlow = 33036,
	    }
	}
}
