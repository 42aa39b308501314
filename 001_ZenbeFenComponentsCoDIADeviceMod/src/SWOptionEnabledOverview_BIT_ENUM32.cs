/*
 * Supplies the option flags for a bit-enumeration parameter. GetList builds a fresh
 * BitEnumItemsList of four entries. Each entry pairs a list position, a mask taken from the nested
 * enum and a localized label. The enum is the only source of the masks, so the enum and the list
 * must change together.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class SWOptionEnabledOverview_BIT_ENUM32 : IEDDBitEnumerationListProvider
	{
		public BitEnumItemsList GetList()
		{
			return new BitEnumItemsList(new IBitEnumListItem[]
			{
				new BitEnumListItem(0, (uint)SWOptionEnabledOverview_BIT_ENUM32_List.SWOptionEnabledOverview_ExtendedHistoROMAndTrend, new LocalizedString("DeviceModelResources", "ExtendedHistoROMAmdTrend", "32282930-24a0-80a7-a2f3-8999686323e6", "Extended HistoROM", "no description available")),
				new BitEnumListItem(1, (uint)SWOptionEnabledOverview_BIT_ENUM32_List.SWOptionEnabledOverview_SWOptionECC, new LocalizedString("DeviceModelResources", "ElectrodeCleaningCircuit", "b2aba5e5-d87c-908d-be78-fc4f2415e43a", "Electrode cleaning circuit", "no description available")),
				new BitEnumListItem(2, (uint)SWOptionEnabledOverview_BIT_ENUM32_List.SWOptionEnabledOverview_SwOptionHeartbeatVerification, new LocalizedString("DeviceModelResources", "HeartbeatVerification", "2d4b1b26-3ee3-01fc-bae1-81c0787d7fc1", "Heartbeat Verification", "no description available")),
				new BitEnumListItem(3, (uint)SWOptionEnabledOverview_BIT_ENUM32_List.SWOptionEnabledOverview_SwOptionHeartbeatMonitoring, new LocalizedString("DeviceModelResources", "HeartbeatMonitoring", "29252c45-d68d-7889-b5f0-7bc19f897bc5", "Heartbeat Monitoring", "no description available"))
			});
		}

		/// <summary>
		/// Each member has exactly one bit set (bits 0, 5, 15 and 14), so one 32-bit value can hold
		/// several options at once. For example, 32769 = 1 + 32768 carries both Extended HistoROM
		/// and Heartbeat Verification.
		/// </summary>
		public enum SWOptionEnabledOverview_BIT_ENUM32_List : uint
		{
			SWOptionEnabledOverview_ExtendedHistoROMAndTrend = 1u,
			SWOptionEnabledOverview_SWOptionECC = 32u,
			/// <summary>
			/// Verification takes a higher bit than Monitoring although it is listed first, so list
			/// position does not follow bit order.
			/// </summary>
			SWOptionEnabledOverview_SwOptionHeartbeatVerification = 32768u,
			SWOptionEnabledOverview_SwOptionHeartbeatMonitoring = 16384u
		}
	}
}
