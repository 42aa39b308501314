/*
 * Provides the corrected-volume-flow unit choices for an enumeration parameter. GetList creates a
 * new EnumItemsList of 32 entries on every call. Each entry pairs a position from 0 to 31, the
 * uint code of one nested enum member and a localized label carrying the unit text, such as Nm³/h.
 * Positions follow the order of the array, not the numeric order of the codes, so inserting a unit
 * in the middle shifts the position of every entry after it.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class StdVolumeFlow_ENUM16 : IEDDEnumerationListProvider
	{
		/// <summary>
		/// Callers get a separate list instance on each call. Entries are grouped by volume unit,
		/// and within each group they run per second, per minute, per hour and per day.
		/// </summary>
		public EnumItemsList GetList()
		{
			// Every entry casts its enum member to uint, so changing a member's value changes the
			// reported code without touching the list. Removing a member stops the matching entry
			// from compiling.
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalLiter_per_Second, new LocalizedString("DeviceModelResources", "NormalLiter_per_Second", "979b9eee-ddc0-58b1-3485-1e16482d3865", "Nl/s", "no description available")),
				new EnumListItem(1, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalLiter_per_Minute, new LocalizedString("DeviceModelResources", "NormalLiter_per_Minute", "989b98f2-e8c6-5eb2-3485-1e104c383e6b", "Nl/min", "no description available")),
				new EnumListItem(2, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalLiter_per_Hour, new LocalizedString("DeviceModelResources", "NormalLiter_per_Hour", "57bbe4f9-6950-d44a-5c81-1c0550453d50", "Nl/h", "no description available")),
				new EnumListItem(3, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalLiter_per_Day, new LocalizedString("DeviceModelResources", "NormalLiter_per_Day", "91c86a7b-7430-f155-4d8e-091237561724", "Nl/d", "no description available")),
				new EnumListItem(4, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalcubicMeterPerSecond, new LocalizedString("DeviceModelResources", "NormalcubicMeterPerSecond", "71c8ebd1-dd73-4bba-b7d5-8c80b9a3155a", "Nm³/s", "no description available")),
				new EnumListItem(5, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalcubicMeterPerMinute, new LocalizedString("DeviceModelResources", "NormalcubicMeterPerMinute", "7ccef1d2-dd73-4bba-b1d9-9786bfa40f5e", "Nm³/min", "no description available")),
				new EnumListItem(6, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalcubicMeterPerHour, new LocalizedString("DeviceModelResources", "NormalcubicMeterPerHour", "aacbdaa6-e0b9-2ca6-d8e4-32103f40ed66", "Nm³/h", "no description available")),
				new EnumListItem(7, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_NormalcubicMeterPerDay, new LocalizedString("DeviceModelResources", "NormalcubicMeterPerDay", "9fc5a7dc-f086-39bb-5a84-1f17392a0267", "Nm³/d", "no description available")),
				new EnumListItem(8, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicMeterPerSecond, new LocalizedString("DeviceModelResources", "StandardcubicMeterPerSecond", "ec2fc4db-d39d-668c-b6c0-929e9c8186d9", "Sm³/s", "no description available")),
				new EnumListItem(9, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicMeterPerMinute, new LocalizedString("DeviceModelResources", "StandardcubicMeterPerMinute", "ec34cfe1-d99e-668c-b6c0-929e968591df", "Sm³/min", "no description available")),
				new EnumListItem(10, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicMeterPerHour, new LocalizedString("DeviceModelResources", "StandardcubicMeterPerHour", "67d5bae0-eb8c-7985-a3e5-68a9c17f3469", "Sm³/h", "no description available")),
				new EnumListItem(11, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicMeterPerDay, new LocalizedString("DeviceModelResources", "StandardcubicMeterPerDay", "5db1d6dc-d0ba-44a7-a6b4-92a54b1f2170", "Sm³/d", "no description available")),
				new EnumListItem(12, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicFootPerSecond, new LocalizedString("DeviceModelResources", "StandardcubicFootPerSecond", "7dcfcabd-eba2-5a98-8ff9-719d9b929dc1", "Sft³/s", "no description available")),
				new EnumListItem(13, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicFootPerMinute, new LocalizedString("DeviceModelResources", "StandardcubicFootPerMinute", "81dad0c3-eca2-5a98-8ff9-6ba1a698a3bc", "Sft³/min", "no description available")),
				new EnumListItem(14, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicFootPerHour, new LocalizedString("DeviceModelResources", "StandardcubicFootPerHour", "88bed9d7-df98-59b4-75e9-a1ad29342e46", "Sft³/h", "no description available")),
				new EnumListItem(15, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_StandardcubicFootPerDay, new LocalizedString("DeviceModelResources", "StandardcubicFootPerDay", "5debc6d0-dc9a-737c-8b05-1e3a3b21353c", "Sft³/d", "no description available")),
				new EnumListItem(16, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_UserCorrVolumeFlowPerSecond, new LocalizedString("DeviceModelResources", "UserCorrVolumeFlowPerSecond", "f439ded8-e588-6aa2-d2a5-8e89ae8598ab", "UserCrVol./s", "no description available")),
				new EnumListItem(17, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_UserCorrVolumeFlowPerMinute, new LocalizedString("DeviceModelResources", "UserCorrVolumeFlowPerMinute", "f43ee9de-eb89-6aa2-d2a5-8e89a889a3b1", "UserCrVol./min", "no description available")),
				new EnumListItem(18, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_UserCorrVolumeFlowPerHour, new LocalizedString("DeviceModelResources", "UserCorrVolumeFlowPerHour", "81dfe0b4-dda2-8993-bfa5-6eb5d3763252", "UserCrVol./h", "no description available")),
				new EnumListItem(19, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_UserCorrVolumeFlowPerDay, new LocalizedString("DeviceModelResources", "UserCorrVolumeFlowPerDay", "75c9c5c7-d6c8-54b5-9da3-8abf421d2f5b", "UserCrVol./d", "no description available")),
				new EnumListItem(20, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusGallonPerSecond, new LocalizedString("DeviceModelResources", "SusGallonPerSecond", "34446480-5f46-0a14-4d7f-0d363e3af36b", "Sgal/s (us)", "no description available")),
				new EnumListItem(21, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusGallonPerMinute, new LocalizedString("DeviceModelResources", "SusGallonPerMinute", "34446480-5f46-0a0e-518a-0d404a40f96c", "Sgal/min (us)", "no description available")),
				new EnumListItem(22, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusGallonPerHour, new LocalizedString("DeviceModelResources", "SusGallonPerHour", "22696f83-6127-012b-3a8e-3234c9e0a5d8", "Sgal/h (us)", "no description available")),
				new EnumListItem(23, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusGallonPerDay, new LocalizedString("DeviceModelResources", "SusGallonPerDay", "2d697282-433c-0ef8-459c-a9b5ebde79f2", "Sgal/d (us)", "no description available")),
				new EnumListItem(24, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusBarrelPerSecond, new LocalizedString("DeviceModelResources", "SusBarrelPerSecond", "3a455a84-653c-0814-4d7f-0d363e3aee6b", "Sbbl/s (us;liq.)", "no description available")),
				new EnumListItem(25, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusBarrelPerMinute, new LocalizedString("DeviceModelResources", "SusBarrelPerMinute", "3a455a84-653c-080e-518a-0d404a40f46c", "Sbbl/min (us;liq.)", "no description available")),
				new EnumListItem(26, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusBarrelPerHour, new LocalizedString("DeviceModelResources", "SusBarrelPerHour", "28756b77-5f27-012b-3a8e-3234c9e0a0d3", "Sbbl/h (us;liq.)", "no description available")),
				new EnumListItem(27, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SusBarrelPerDay, new LocalizedString("DeviceModelResources", "SusBarrelPerDay", "39755e7e-433c-0ef8-459c-a9b5ebde6ff2", "Sbbl/d (us;liq.)", "no description available")),
				new EnumListItem(28, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SimpGallonPerSecond, new LocalizedString("DeviceModelResources", "SimpGallonPerSecond", "8dce705c-722e-fa52-445f-13442c2f1e3a", "Sgal/s (imp)", "no description available")),
				new EnumListItem(29, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SimpGallonPerMinute, new LocalizedString("DeviceModelResources", "SimpGallonPerMinute", "93cf705c-722e-fa52-3e63-1e4a2c342940", "Sgal/min (imp)", "no description available")),
				new EnumListItem(30, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SimpGallonPerHour, new LocalizedString("DeviceModelResources", "SimpGallonPerHour", "26446181-7d31-fc33-308b-08443f2bc4e4", "Sgal/h (imp)", "no description available")),
				new EnumListItem(31, (uint)StdVolumeFlow_ENUM16_List.StdVolumeFlow_SimpGallonPerDay, new LocalizedString("DeviceModelResources", "SimpGallonPerDay", "fc5e6c81-8030-de48-394f-253bbdcec8e7", "Sgal/d (imp)", "no description available"))
			});
		}

		/// <summary>
		/// Holds the numeric code for each unit. All codes are below 65536, so they fit in 16 bits
		/// even though the declared underlying type is uint.
		/// </summary>
		public enum StdVolumeFlow_ENUM16_List : uint
		{
			/// <summary>
			/// The normal-liter group uses the consecutive codes 1592 to 1595 in second, minute,
			/// hour, day order.
			/// </summary>
			StdVolumeFlow_NormalLiter_per_Second = 1592u,
			StdVolumeFlow_NormalLiter_per_Minute = 1593u,
			StdVolumeFlow_NormalLiter_per_Hour = 1594u,
			StdVolumeFlow_NormalLiter_per_Day = 1595u,
			/// <summary>
			/// The normal-cubic-meter codes 1588 to 1591 are lower than the normal-liter codes,
			/// even though they are listed after them. List position therefore cannot be derived
			/// from the code.
			/// </summary>
			StdVolumeFlow_NormalcubicMeterPerSecond = 1588u,
			StdVolumeFlow_NormalcubicMeterPerMinute = 1589u,
			StdVolumeFlow_NormalcubicMeterPerHour = 1590u,
			StdVolumeFlow_NormalcubicMeterPerDay = 1591u,
			/// <summary>
			/// Standard cubic meters continue the run at 1596 to 1599.
			/// </summary>
			StdVolumeFlow_StandardcubicMeterPerSecond = 1596u,
			StdVolumeFlow_StandardcubicMeterPerMinute = 1597u,
			StdVolumeFlow_StandardcubicMeterPerHour = 1598u,
			StdVolumeFlow_StandardcubicMeterPerDay = 1599u,
			/// <summary>
			/// The standard-cubic-foot group is not contiguous. Per second and per day use 1604 and
			/// 1605, while per minute and per hour use 1360 and 1361, so these four codes cannot be
			/// computed as a base value plus an offset.
			/// </summary>
			StdVolumeFlow_StandardcubicFootPerSecond = 1604u,
			/// <summary>
			/// At 1360, this is the lowest code in the enum.
			/// </summary>
			StdVolumeFlow_StandardcubicFootPerMinute = 1360u,
			StdVolumeFlow_StandardcubicFootPerHour = 1361u,
			StdVolumeFlow_StandardcubicFootPerDay = 1605u,
			/// <summary>
			/// The user-corrected group counts down: per second is 32995 and per day is 32992, the
			/// reverse of the time-unit order used in the other groups.
			/// </summary>
			StdVolumeFlow_UserCorrVolumeFlowPerSecond = 32995u,
			StdVolumeFlow_UserCorrVolumeFlowPerMinute = 32994u,
			StdVolumeFlow_UserCorrVolumeFlowPerHour = 32993u,
			StdVolumeFlow_UserCorrVolumeFlowPerDay = 32992u,
			/// <summary>
			/// US gallon flow units take 32853 to 32856. The code just below, 32852, is the US
			/// gallon volume code in StdVolume_ENUM16.
			/// </summary>
			StdVolumeFlow_SusGallonPerSecond = 32853u,
			StdVolumeFlow_SusGallonPerMinute = 32854u,
			StdVolumeFlow_SusGallonPerHour = 32855u,
			StdVolumeFlow_SusGallonPerDay = 32856u,
			/// <summary>
			/// US barrel flow units start at 32858, skipping 32857, which StdVolume_ENUM16 uses for
			/// the US barrel volume unit.
			/// </summary>
			StdVolumeFlow_SusBarrelPerSecond = 32858u,
			StdVolumeFlow_SusBarrelPerMinute = 32859u,
			StdVolumeFlow_SusBarrelPerHour = 32860u,
			StdVolumeFlow_SusBarrelPerDay = 32861u,
			/// <summary>
			/// Imperial gallon flow units take 32863 to 32866, skipping 32862, the imperial gallon
			/// volume code in StdVolume_ENUM16. Each of these three gallon and barrel flow groups
			/// therefore sits directly after its volume code.
			/// </summary>
			StdVolumeFlow_SimpGallonPerSecond = 32863u,
			StdVolumeFlow_SimpGallonPerMinute = 32864u,
			StdVolumeFlow_SimpGallonPerHour = 32865u,
			/// <summary>
			/// At 32866, this is the highest code in the enum, and it is the last list entry, at
			/// position 31.
			/// </summary>
			StdVolumeFlow_SimpGallonPerDay = 32866u
		}
	}
}
