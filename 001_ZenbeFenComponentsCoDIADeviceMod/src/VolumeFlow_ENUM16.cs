/*
 * Holds a fixed catalogue of 88 volume-flow units. A nested enum gives each unit's numeric code,
 * and GetList builds a matching list in which every entry pairs a running position, that same code
 * and a localized text. Entries are grouped by volume unit, and each group lists per second, per
 * minute, per hour and per day in that order. The list follows the enum's declaration order entry
 * for entry. The enum and the list share no code, so their numbers agree only because both are
 * written out by hand, and a unit added to one has to be added to the other. GetList keeps no
 * state and builds a fresh list on every call.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Infrastructure.ResourceWrapper;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
	/// <summary>
	/// The class has no fields and only one method, GetList, so an instance carries no data and
	/// every instance returns lists with the same contents.
	/// </summary>
	public class VolumeFlow_ENUM16 : IEDDEnumerationListProvider {

		/// <summary>
		/// Backed by uint, the member values are codes, not positions. GetList position 0 carries
		/// code 1511, not 0, so casting a list position straight to this enum gives a wrong or
		/// undefined member; look up by code instead. Codes range from 1347 to 32830 and are not
		/// declared in ascending order.
		/// </summary>
		public enum VolumeFlow_ENUM16_List : uint {
			/// <summary>
			/// Each unit family takes four members in the fixed order second, minute, hour, day.
			/// GetList repeats that order, so these four members are positions 0 to 3 with texts
			/// cm³/s, cm³/min, cm³/h and cm³/d.
			/// </summary>
			VolumeFlow_cubiccentiMeterPerSecond = 1511,
			VolumeFlow_cubiccentiMeterPerMinute = 1512,
			VolumeFlow_cubiccentiMeterPerHour = 1513,
			VolumeFlow_cubiccentiMeterPerDay = 1514,
			/// <summary>
			/// Codes fall into two separate bands, 1347 to 1645 and 32799 to 32830, rather than one
			/// run. This group (32811 to 32814) sits in the upper band, although its neighbours in
			/// the list are in the lower one.
			/// </summary>
			VolumeFlow_cubicdeciMeterPerSecond = 32811,
			VolumeFlow_cubicdeciMeterPerMinute = 32812,
			VolumeFlow_cubicdeciMeterPerHour = 32813,
			VolumeFlow_cubicdeciMeterPerDay = 32814,
			/// <summary>
			/// These are positions 8 to 11. Codes 1347 to 1350 are consecutive, and the liter
			/// group's 1351 to 1354 continues the run in code order, although the list puts the
			/// milliliter group between them.
			/// </summary>
			VolumeFlow_cubicMeterPerSecond = 1347,
			VolumeFlow_cubicMeterPerMinute = 1348,
			VolumeFlow_cubicMeterPerHour = 1349,
			VolumeFlow_cubicMeterPerDay = 1350,
			/// <summary>
			/// The milliliter group is not consecutive: per minute is 1563, while the other three
			/// are 1577, 1578 and 1579. A code therefore cannot be derived by adding an offset to a
			/// group's per-second code; each one must be taken as written.
			/// </summary>
			VolumeFlow_milliLiterPerSecond = 1577,
			VolumeFlow_milliLiterPerMinute = 1563,
			VolumeFlow_milliLiterPerHour = 1578,
			VolumeFlow_milliLiterPerDay = 1579,
			VolumeFlow_LiterPerSecond = 1351,
			VolumeFlow_LiterPerMinute = 1352,
			VolumeFlow_LiterPerHour = 1353,
			VolumeFlow_LiterPerDay = 1354,
			/// <summary>
			/// Hectoliter codes 1633 to 1636 are consecutive, at positions 20 to 23, with texts
			/// from hl/s to hl/d.
			/// </summary>
			VolumeFlow_hectoLiter_per_Second = 1633,
			VolumeFlow_hectoLiter_per_Minute = 1634,
			VolumeFlow_hectoLiter_per_Hour = 1635,
			VolumeFlow_hectoLiter_per_Day = 1636,
			/// <summary>
			/// The megaliter group mixes bands: per second, minute and hour are 32815 to 32817, but
			/// per day is 1355. That per-day code directly follows liter per day at 1354.
			/// </summary>
			VolumeFlow_megaLiter_per_Second = 32815,
			VolumeFlow_megaLiter_per_Minute = 32816,
			VolumeFlow_megaLiter_per_Hour = 32817,
			VolumeFlow_megaLiter_per_Day = 1355,
			/// <summary>
			/// Acre-foot codes 1580 to 1583 are continued in code order by the fluid-ounce group at
			/// 1584 to 1587, though the list puts the cubic-foot group, 1356 to 1359, between them.
			/// </summary>
			VolumeFlow_AcreFootPerSecond = 1580,
			VolumeFlow_AcreFootPerMinute = 1581,
			VolumeFlow_AcreFootPerHour = 1582,
			VolumeFlow_AcreFootPerDay = 1583,
			VolumeFlow_CubicFootPerSecond = 1356,
			VolumeFlow_CubicFootPerMinute = 1357,
			VolumeFlow_CubicFootPerHour = 1358,
			VolumeFlow_CubicFootPerDay = 1359,
			/// <summary>
			/// Fluid-ounce texts carry the suffix "(us)", as do the gallon, kilogallon and
			/// megagallon texts. That suffix is how the list tells these units apart from the
			/// "(imp)" imperial ones.
			/// </summary>
			VolumeFlow_FluidOuncePerSecond = 1584,
			VolumeFlow_FluidOuncePerMinute = 1585,
			VolumeFlow_FluidOuncePerHour = 1586,
			VolumeFlow_FluidOuncePerDay = 1587,
			/// <summary>
			/// US gallon codes 1362 to 1365 sit at positions 40 to 43. Imperial gallons declared
			/// further down use 1367 to 1370, so 1366, MegaGallonPerDay, falls between the two
			/// groups in code order.
			/// </summary>
			VolumeFlow_GallonPerSecond = 1362,
			VolumeFlow_GallonPerMinute = 1363,
			VolumeFlow_GallonPerHour = 1364,
			VolumeFlow_GallonPerDay = 1365,
			/// <summary>
			/// Kilogallon codes step by 4 (1450, 1454, 1458, 1462). Megagallon per second, minute
			/// and hour fill the next slots, 1451, 1455 and 1459, so the two groups interleave,
			/// while MegaGallonPerDay breaks the pattern with 1366.
			/// </summary>
			VolumeFlow_kiloGallon_per_Second = 1450,
			VolumeFlow_kiloGallon_per_Minute = 1454,
			VolumeFlow_kiloGallon_per_Hour = 1458,
			VolumeFlow_kiloGallon_per_Day = 1462,
			VolumeFlow_MegaGallonPerSecond = 1451,
			VolumeFlow_MegaGallonPerMinute = 1455,
			VolumeFlow_MegaGallonPerHour = 1459,
			VolumeFlow_MegaGallonPerDay = 1366,
			/// <summary>
			/// The four barrel groups in the US family are told apart in their texts by
			/// "(us;liq.)", "(us;beer)", "(us;oil)" and "(us;tank)". The liquid group's codes 1637
			/// to 1640 are followed by the beer group's 1642 to 1645, skipping 1641.
			/// </summary>
			VolumeFlow_BarrelLiquidPerSecond = 1637,
			VolumeFlow_BarrelLiquidPerMinute = 1638,
			VolumeFlow_BarrelLiquidPerHour = 1639,
			VolumeFlow_BarrelLiquidPerDay = 1640,
			VolumeFlow_BarrelFederalPerSecond = 1642,
			VolumeFlow_BarrelFederalPerMinute = 1643,
			VolumeFlow_BarrelFederalPerHour = 1644,
			VolumeFlow_BarrelFederalPerDay = 1645,
			/// <summary>
			/// Oil barrel codes 1371 to 1374 continue directly after imperial gallon per day at
			/// 1370 in code order, though this group is declared before the imperial gallons.
			/// Declaration order and code order differ throughout the enum.
			/// </summary>
			VolumeFlow_BarrelOilPerSecond = 1371,
			VolumeFlow_BarrelOilPerMinute = 1372,
			VolumeFlow_BarrelOilPerHour = 1373,
			VolumeFlow_BarrelOilPerDay = 1374,
			/// <summary>
			/// Tank barrel codes 32819 to 32822 are consecutive, and no member uses 32818, which
			/// lies between them and megaLiter_per_Hour at 32817.
			/// </summary>
			VolumeFlow_BarrelTankPerSecond = 32819,
			VolumeFlow_BarrelTankPerMinute = 32820,
			VolumeFlow_BarrelTankPerHour = 32821,
			VolumeFlow_BarrelTankPerDay = 32822,
			/// <summary>
			/// Imperial gallon codes 1367 to 1370 sit at positions 68 to 71 with texts ending in
			/// "(imp)". The mega imperial group that follows steps by 4 (1466, 1470, 1474, 1478),
			/// like the kilogallon group.
			/// </summary>
			VolumeFlow_ImperialGallonPerSecond = 1367,
			VolumeFlow_ImperialGallonPerMinute = 1368,
			VolumeFlow_ImperialGallonPerHour = 1369,
			VolumeFlow_ImperialGallonPerDay = 1370,
			VolumeFlow_MegaImperialGallonPerSecond = 1466,
			VolumeFlow_MegaImperialGallonPerMinute = 1470,
			VolumeFlow_MegaImperialGallonPerHour = 1474,
			VolumeFlow_MegaImperialGallonPerDay = 1478,
			/// <summary>
			/// The imperial beer barrel codes 32823 to 32826 and oil barrel codes 32827 to 32830
			/// form one consecutive run. 32830 is the highest code in the enum, and their texts are
			/// marked "(imp;beer)" and "(imp;oil)".
			/// </summary>
			VolumeFlow_ImperialBarrelFederal_per_Second = 32823,
			VolumeFlow_ImperialBarrelFederal_per_Minute = 32824,
			VolumeFlow_ImperialBarrelFederal_per_Hour = 32825,
			VolumeFlow_ImperialBarrelFederal_per_Day = 32826,
			VolumeFlow_ImperialBarrelOil_per_Second = 32827,
			VolumeFlow_ImperialBarrelOil_per_Minute = 32828,
			VolumeFlow_ImperialBarrelOil_per_Hour = 32829,
			VolumeFlow_ImperialBarrelOil_per_Day = 32830,
			/// <summary>
			/// This user volume group is declared last and fills list positions 84 to 87. Its
			/// codes, 32799 to 32802, are the lowest in the upper band, which again shows that
			/// sorting by code would reorder the list. Its texts read "User vol." rather than a
			/// unit symbol.
			/// </summary>
			VolumeFlow_UserVolumeFlowPerSecond = 32799,
			VolumeFlow_UserVolumeFlowPerMinute = 32800,
			VolumeFlow_UserVolumeFlowPerHour = 32801,
			VolumeFlow_UserVolumeFlowPerDay = 32802,
		}
		

		/// <summary>
		/// Builds a new array of 88 EnumListItem objects and a new EnumItemsList around it on each
		/// call, so two calls never return the same instances. Each item's first argument is its
		/// position cast to ushort, running 0 to 87 without gaps. The second is the code equal to
		/// the enum member declared at that same position. The third is the localized text.
		/// </summary>
		public EnumItemsList GetList() {
			// Every LocalizedString has five arguments: the resource group "DeviceModelResources",
			// a key equal to the enum member name with "VolumeFlow_" removed, an identifier string
			// unique to the entry, the unit text, and the same description text for every entry.
			// For example, position 13 carries code 1563, matching VolumeFlow_milliLiterPerMinute,
			// with key "milliLiterPerMinute" and text "ml/min". A new entry needs the next
			// position, a code matching its enum member and a key matching that member's name;
			// underscores such as those in "hectoLiter_per_Second" are kept in the key as written.
			EnumListItem[] items = new EnumListItem[] {
				new EnumListItem((ushort)0,1511,new LocalizedString("DeviceModelResources","cubiccentiMeterPerSecond","97c0c191-e4a7-9f87-ae8e-0a2b2d421f7d","cm³/s","no description available")),
				new EnumListItem((ushort)1,1512,new LocalizedString("DeviceModelResources","cubiccentiMeterPerMinute","97c0c18b-e8b2-a58d-af8e-042f3848257e","cm³/min","no description available")),
				new EnumListItem((ushort)2,1513,new LocalizedString("DeviceModelResources","cubiccentiMeterPerHour","cfa2b2b4-eb46-3b28-4567-fa5c3f43fa6f","cm³/h","no description available")),
				new EnumListItem((ushort)3,1514,new LocalizedString("DeviceModelResources","cubiccentiMeterPerDay","8ec2b63f-7b4f-411d-297f-063f500e148e","cm³/d","no description available")),
				new EnumListItem((ushort)4,32811,new LocalizedString("DeviceModelResources","cubicdeciMeterPerSecond","b2a4b9b7-d9c0-742c-5248-185039400060","dm³/s","no description available")),
				new EnumListItem((ushort)5,32812,new LocalizedString("DeviceModelResources","cubicdeciMeterPerMinute","b29ebdc2-dfc6-752c-5242-1c5b3f460160","dm³/min","no description available")),
				new EnumListItem((ushort)6,32813,new LocalizedString("DeviceModelResources","cubicdeciMeterPerHour","aebac74f-6c51-1416-4e64-226027242159","dm³/h","no description available")),
				new EnumListItem((ushort)7,32814,new LocalizedString("DeviceModelResources","cubicdeciMeterPerDay","bf3f5650-6a57-f72e-5d51-21422935055f","dm³/d","no description available")),
				new EnumListItem((ushort)8,1347,new LocalizedString("DeviceModelResources","cubicMeterPerSecond","3c4e4250-7941-102c-5869-173b372c1216","m³/s","no description available")),
				new EnumListItem((ushort)9,1348,new LocalizedString("DeviceModelResources","cubicMeterPerMinute","3c4e4250-793b-1437-5e69-1c463d321316","m³/min","no description available")),
				new EnumListItem((ushort)10,1349,new LocalizedString("DeviceModelResources","cubicMeterPerHour","3e75424e-6429-3c21-587c-23edc6b1aef9","m³/h","no description available")),
				new EnumListItem((ushort)11,1350,new LocalizedString("DeviceModelResources","cubicMeterPerDay","4d664f2c-7932-003e-4f0b-c2dacdab9812","m³/d","no description available")),
				new EnumListItem((ushort)12,1577,new LocalizedString("DeviceModelResources","milliLiterPerSecond","424d4650-7941-102c-625d-213e471f2019","ml/s","no description available")),
				new EnumListItem((ushort)13,1563,new LocalizedString("DeviceModelResources","milliLiterPerMinute","424d4650-793b-1437-685d-26494d252119","ml/min","no description available")),
				new EnumListItem((ushort)14,1578,new LocalizedString("DeviceModelResources","milliLiterPerHour","4275424e-6429-3c21-6270-37e4d6b3b8f8","ml/h","no description available")),
				new EnumListItem((ushort)15,1579,new LocalizedString("DeviceModelResources","milliLiterPerDay","4d664f2c-7932-003e-5909-c0e7d6b09b16","ml/d","no description available")),
				new EnumListItem((ushort)16,1351,new LocalizedString("DeviceModelResources","LiterPerSecond","2c575f54-74df-b9af-c810-c4e6c3b0bdfd","l/s","no description available")),
				new EnumListItem((ushort)17,1352,new LocalizedString("DeviceModelResources","LiterPerMinute","2a667060-7be0-b9af-c810-c4e6c3b0bdf7","l/min","no description available")),
				new EnumListItem((ushort)18,1353,new LocalizedString("DeviceModelResources","LiterPerHour","2efd02e8-01c7-c3d7-c40e-afd9e593ba20","l/h","no description available")),
				new EnumListItem((ushort)19,1354,new LocalizedString("DeviceModelResources","LiterPerDay","b7ef06d5-ede4-cec8-d1eb-c4e6b7acc4aa","l/d","no description available")),
				new EnumListItem((ushort)20,1633,new LocalizedString("DeviceModelResources","hectoLiter_per_Second","abe3bf33-7062-1f29-406b-236434f91d75","hl/s","no description available")),
				new EnumListItem((ushort)21,1634,new LocalizedString("DeviceModelResources","hectoLiter_per_Minute","b1e9c033-7062-1f23-4476-296a35f32180","hl/min","no description available")),
				new EnumListItem((ushort)22,1635,new LocalizedString("DeviceModelResources","hectoLiter_per_Hour","484d555b-6c60-191c-507f-202b48222521","hl/h","no description available")),
				new EnumListItem((ushort)23,1636,new LocalizedString("DeviceModelResources","hectoLiter_per_Day","256a604c-794d-2a0d-4f70-f14d4faac31c","hl/d","no description available")),
				new EnumListItem((ushort)24,32815,new LocalizedString("DeviceModelResources","megaLiter_per_Second","ab3a6650-794d-0d39-4979-202812352f73","Ml/s","no description available")),
				new EnumListItem((ushort)25,32816,new LocalizedString("DeviceModelResources","megaLiter_per_Minute","ac3a6650-794d-073d-547f-262316403579","Ml/min","no description available")),
				new EnumListItem((ushort)26,32817,new LocalizedString("DeviceModelResources","megaLiter_per_Hour","4f62624e-734b-0845-5552-215325cbbbe9","Ml/h","no description available")),
				new EnumListItem((ushort)27,1355,new LocalizedString("DeviceModelResources","megaLiter_per_Day","5a536f3b-8440-1124-3e58-39d5b4c5a607","Ml/d","no description available")),
				new EnumListItem((ushort)28,1580,new LocalizedString("DeviceModelResources","AcreFootPerSecond","33684f2f-7932-2f35-2863-03d7b9cf9b1c","af/s","no description available")),
				new EnumListItem((ushort)29,1581,new LocalizedString("DeviceModelResources","AcreFootPerMinute","33684f29-7d37-3946-2f69-04d7b9cf9b1c","af/min","no description available")),
				new EnumListItem((ushort)30,1582,new LocalizedString("DeviceModelResources","AcreFootPerHour","14597107-8066-3fc2-95f8-cfd98dd9c421","af/h","no description available")),
				new EnumListItem((ushort)31,1583,new LocalizedString("DeviceModelResources","AcreFootPerDay","2966431c-7cf4-b9a4-b708-c2bab6d9c9fc","af/d","no description available")),
				new EnumListItem((ushort)32,1356,new LocalizedString("DeviceModelResources","CubicFootPerSecond","2e4e615d-4546-3026-2a6f-1c2a3ea3be0b","ft³/s","no description available")),
				new EnumListItem((ushort)33,1357,new LocalizedString("DeviceModelResources","CubicFootPerMinute","2e4e615d-3f4a-3b26-347b-22303fa3be0b","ft³/min","no description available")),
				new EnumListItem((ushort)34,1358,new LocalizedString("DeviceModelResources","CubicFootPerHour","5753424e-5c33-3f4b-28ea-c2dacda49b17","ft³/h","no description available")),
				new EnumListItem((ushort)35,1359,new LocalizedString("DeviceModelResources","CubicFootPerDay","5c2f575b-2a3e-4dc2-991d-afe1c787c417","ft³/d","no description available")),
				new EnumListItem((ushort)36,1584,new LocalizedString("DeviceModelResources","FluidOuncePerSecond","3b43524a-7734-102c-3b60-2a3b1b253510","fl oz/s (us)","no description available")),
				new EnumListItem((ushort)37,1585,new LocalizedString("DeviceModelResources","FluidOuncePerMinute","3b43524a-772e-1437-4160-2f46212b3610","fl oz/min (us)","no description available")),
				new EnumListItem((ushort)38,1586,new LocalizedString("DeviceModelResources","FluidOuncePerHour","4c624041-6429-3c21-3b73-19e4dab3bff5","fl oz/h (us)","no description available")),
				new EnumListItem((ushort)39,1587,new LocalizedString("DeviceModelResources","FluidOuncePerDay","4557422c-7932-003e-32e4-ccedceaeaa1c","fl oz/d (us)","no description available")),
				new EnumListItem((ushort)40,1362,new LocalizedString("DeviceModelResources","GallonPerSecond","5835573d-8058-23c2-a1f4-c3e7dfd78603","gal/s (us)","no description available")),
				new EnumListItem((ushort)41,1363,new LocalizedString("DeviceModelResources","GallonPerMinute","58295f53-8c64-25c2-a1f4-c3e7dfd78603","gal/min (us)","no description available")),
				new EnumListItem((ushort)42,1364,new LocalizedString("DeviceModelResources","GallonPerHour","554c6eeb-14da-a1c4-c600-c6e9c0cea8e5","gal/h (us)","no description available")),
				new EnumListItem((ushort)43,1365,new LocalizedString("DeviceModelResources","GallonPerDay","5fd2edef-01c2-bbcf-c603-c5cbd5db7afe","gal/d (us)","no description available")),
				new EnumListItem((ushort)44,1450,new LocalizedString("DeviceModelResources","kiloGallon_per_Second","beda9748-735a-2925-436f-2c5f0c0f2371","kgal/s (us)","no description available")),
				new EnumListItem((ushort)45,1454,new LocalizedString("DeviceModelResources","kiloGallon_per_Minute","c4e09848-735a-291f-477a-32650d09277c","kgal/min (us)","no description available")),
				new EnumListItem((ushort)46,1458,new LocalizedString("DeviceModelResources","kiloGallon_per_Hour","2a5e5853-765c-191c-5383-2926233b3114","kgal/h (us)","no description available")),
				new EnumListItem((ushort)47,1462,new LocalizedString("DeviceModelResources","kiloGallon_per_Day","44695856-754d-2a0d-5274-fa4b2bc8c1eb","kgal/d (us)","no description available")),
				new EnumListItem((ushort)48,1451,new LocalizedString("DeviceModelResources","MegaGallonPerSecond","2a5e4948-833d-102c-4259-1c3305301e06","Mgal/s (us)","no description available")),
				new EnumListItem((ushort)49,1455,new LocalizedString("DeviceModelResources","MegaGallonPerMinute","2a5e4948-8337-1437-4859-213e0b361f06","Mgal/min (us)","no description available")),
				new EnumListItem((ushort)50,1459,new LocalizedString("DeviceModelResources","MegaGallonPerHour","4f694c4a-6429-3c21-426c-12d5afbd9906","Mgal/h (us)","no description available")),
				new EnumListItem((ushort)51,1366,new LocalizedString("DeviceModelResources","MegaGallonPerDay","4f6c4b2c-7932-003e-39e4-b7d7a9a3b311","Mgal/d (us)","no description available")),
				new EnumListItem((ushort)52,1637,new LocalizedString("DeviceModelResources","BarrelLiquidPerSecond","c6e4bf47-3e4a-3e2c-245b-1d553d1ad966","bbl/s (us;liq.)","no description available")),
				new EnumListItem((ushort)53,1638,new LocalizedString("DeviceModelResources","BarrelLiquidPerMinute","cceac047-3e4a-3e26-2866-235b3e14dd71","bbl/min (us;liq.)","no description available")),
				new EnumListItem((ushort)54,1639,new LocalizedString("DeviceModelResources","BarrelLiquidPerHour","4a704244-6356-3610-156e-4229183e1714","bbl/h (us;liq.)","no description available")),
				new EnumListItem((ushort)55,1640,new LocalizedString("DeviceModelResources","BarrelLiquidPerDay","51505f4c-674a-31f7-1c7f-012541d9a407","bbl/d (us;liq.)","no description available")),
				new EnumListItem((ushort)56,1642,new LocalizedString("DeviceModelResources","BarrelFederalPerSecond","9ec9e0ab-de12-253a-0e6b-225d2531fd33","bbl/s (us;beer)","no description available")),
				new EnumListItem((ushort)57,1643,new LocalizedString("DeviceModelResources","BarrelFederalPerMinute","a2d4e6b1-df12-253a-086f-2d632b32fd2d","bbl/min (us;beer)","no description available")),
				new EnumListItem((ushort)58,1644,new LocalizedString("DeviceModelResources","BarrelFederalPerHour","bc596b1e-7330-2548-fe6f-235938f1fc85","bbl/h (us;beer)","no description available")),
				new EnumListItem((ushort)59,1645,new LocalizedString("DeviceModelResources","BarrelFederalPerDay","3d60453d-7231-3237-0645-3c53ec2a1810","bbl/d (us;beer)","no description available")),
				new EnumListItem((ushort)60,1371,new LocalizedString("DeviceModelResources","BarrelOilPerSecond","4c2e5b55-4546-3026-295b-2c322cd9a707","bbl/s (us;oil)","no description available")),
				new EnumListItem((ushort)61,1372,new LocalizedString("DeviceModelResources","BarrelOilPerMinute","4c2e5b55-3f4a-3b26-3367-32382dd9a707","bbl/min (us;oil)","no description available")),
				new EnumListItem((ushort)62,1373,new LocalizedString("DeviceModelResources","BarrelOilPerHour","494b424e-5c33-3f4b-27d5-bef3d8cca1f0","bbl/h (us;oil)","no description available")),
				new EnumListItem((ushort)63,1374,new LocalizedString("DeviceModelResources","BarrelOilPerDay","4c2f575b-2a3e-4dc2-97f4-cff3cbd3840b","bbl/d (us;oil)","no description available")),
				new EnumListItem((ushort)64,32819,new LocalizedString("DeviceModelResources","BarrelTankPerSecond","4766313d-823a-102c-3755-27441837110c","bbl/s (us;tank)","no description available")),
				new EnumListItem((ushort)65,32820,new LocalizedString("DeviceModelResources","BarrelTankPerMinute","4766313d-8234-1437-3d55-2c4f1e3d120c","bbl/min (us;tank)","no description available")),
				new EnumListItem((ushort)66,32821,new LocalizedString("DeviceModelResources","BarrelTankPerHour","365b4b47-6429-3c21-3768-12e2d8d99f06","bbl/h (us;tank)","no description available")),
				new EnumListItem((ushort)67,32822,new LocalizedString("DeviceModelResources","BarrelTankPerDay","4368482c-7932-003e-2ed5-bef3d8cca6ed","bbl/d (us;tank)","no description available")),
				new EnumListItem((ushort)68,1367,new LocalizedString("DeviceModelResources","ImperialGallonPerSecond","76b0ceab-f2c1-7035-1654-2d445241fb69","gal/s (imp)","no description available")),
				new EnumListItem((ushort)69,1368,new LocalizedString("DeviceModelResources","ImperialGallonPerMinute","76aad2b6-f8c7-7135-164e-314f5847fc69","gal/min (imp)","no description available")),
				new EnumListItem((ushort)70,1369,new LocalizedString("DeviceModelResources","ImperialGallonPerHour","9acadd4c-7256-f12a-3b54-3a583629035a","gal/h (imp)","no description available")),
				new EnumListItem((ushort)71,1370,new LocalizedString("DeviceModelResources","ImperialGallonPerDay","99626244-7d31-0c35-3b53-2b3e3820f876","gal/d (imp)","no description available")),
				new EnumListItem((ushort)72,1466,new LocalizedString("DeviceModelResources","MegaImperialGallonPerSecond","9cc7beae-a5b0-7e96-8bc6-789e9e93816d","Mgal/s (imp)","no description available")),
				new EnumListItem((ushort)73,1470,new LocalizedString("DeviceModelResources","MegaImperialGallonPerMinute","a2cdbfae-a5b0-7e96-8bc0-7ca9a4938678","Mgal/min (imp)","no description available")),
				new EnumListItem((ushort)74,1474,new LocalizedString("DeviceModelResources","MegaImperialGallonPerHour","c4c3aab6-a0a3-8285-afe0-873f1e1d0d74","Mgal/h (imp)","no description available")),
				new EnumListItem((ushort)75,1478,new LocalizedString("DeviceModelResources","MegaImperialGallonPerDay","b1b4c19a-af98-78a1-ae78-0c3729f31983","Mgal/d (imp)","no description available")),
				new EnumListItem((ushort)76,32823,new LocalizedString("DeviceModelResources","ImperialBarrelFederal_per_Second","f9041314-4220-eae1-e9b2-a0b8a6a280db","bbl/s (imp;beer)","no description available")),
				new EnumListItem((ushort)77,32824,new LocalizedString("DeviceModelResources","ImperialBarrelFederal_per_Minute","f9040d12-5131-f6e8-eab2-a0b8a6a280db","bbl/min (imp;beer)","no description available")),
				new EnumListItem((ushort)78,32825,new LocalizedString("DeviceModelResources","ImperialBarrelFederal_per_Hour","e80a2933-5ba0-6576-93e7-94b4a89589be","bbl/h (imp;beer)","no description available")),
				new EnumListItem((ushort)79,32826,new LocalizedString("DeviceModelResources","ImperialBarrelFederal_per_Day","de2322b6-c6ac-4e9b-a3cb-ac9eb1956cca","bbl/d (imp;beer)","no description available")),
				new EnumListItem((ushort)80,32827,new LocalizedString("DeviceModelResources","ImperialBarrelOil_per_Second","efc4d99c-cf9d-76ad-93e3-948eb7696bea","bbl/s (imp;oil)","no description available")),
				new EnumListItem((ushort)81,32828,new LocalizedString("DeviceModelResources","ImperialBarrelOil_per_Minute","fbcadf9d-cf9d-76ad-93e3-9488bb746bf4","bbl/min (imp;oil)","no description available")),
				new EnumListItem((ushort)82,32829,new LocalizedString("DeviceModelResources","ImperialBarrelOil_per_Hour","97b1c79e-d3c8-74b1-91a8-a791b9360279","bbl/h (imp;oil)","no description available")),
				new EnumListItem((ushort)83,32830,new LocalizedString("DeviceModelResources","ImperialBarrelOil_per_Day","7eb8b4b5-e7b2-8e95-6ecc-873b5836f072","bbl/d (imp;oil)","no description available")),
				new EnumListItem((ushort)84,32799,new LocalizedString("DeviceModelResources","UserVolumeFlowPerSecond","a8ba9db8-d6d0-7b3e-485e-fb5136500772","User vol./s","no description available")),
				new EnumListItem((ushort)85,32800,new LocalizedString("DeviceModelResources","UserVolumeFlowPerMinute","a8b4a1c3-dcd6-7c3e-4858-005c3c560872","User vol./min","no description available")),
				new EnumListItem((ushort)86,32801,new LocalizedString("DeviceModelResources","UserVolumeFlowPerHour","b5db9b52-7d68-182e-215a-2f6e1a2f1a69","User vol./h","no description available")),
				new EnumListItem((ushort)87,32802,new LocalizedString("DeviceModelResources","UserVolumeFlowPerDay","cc4a424f-8660-100f-4759-294b1c320a74","User vol./d","no description available")),
			};
			// The array is a local created in this call, and this class keeps no other reference
			// to it, so nothing here changes the list after it is returned.
			return new EnumItemsList(items);
		}
	}
}
