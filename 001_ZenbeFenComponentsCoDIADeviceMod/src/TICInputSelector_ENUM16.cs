/*
 * Lists the inputs the selector can take: off, volume flow, mass flow and corrected volume flow.
 * GetList returns them as a new EnumItemsList on each call, with positions 0 to 3 and codes from
 * the nested enum.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class TICInputSelector_ENUM16 : IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)TICInputSelector_ENUM16_List.TICInputSelector_Off, new LocalizedString("DeviceModelResources", "Off", "adeee60c-105f-4870-7895-5f7e73580f75", "Off", "no description available")),
				new EnumListItem(1, (uint)TICInputSelector_ENUM16_List.TICInputSelector_VolumeFlow, new LocalizedString("DeviceModelResources", "VolumeFlow", "20747c0b-efcb-b7e7-d7eb-ceeae8c57bc4", "Volume flow", "no description available")),
				new EnumListItem(2, (uint)TICInputSelector_ENUM16_List.TICInputSelector_MassFlow, new LocalizedString("DeviceModelResources", "MassFlow", "ba03dd12-19d6-a7bd-d909-d2c4dfc78470", "Mass flow", "no description available")),
				new EnumListItem(3, (uint)TICInputSelector_ENUM16_List.TICInputSelector_StdVolumeFlow, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "11497b77-8323-1d23-5a72-3c242337fcf5", "Corrected volume flow", "no description available"))
			});
		}

		/// <summary>
		/// Off has the code 33004, not 0, so a zero code matches no member. The StdVolumeFlow
		/// member is shown to the user under the label Corrected volume flow, with the resource key
		/// CorrectedVolumeFlow.
		/// </summary>
		public enum TICInputSelector_ENUM16_List : uint
		{
			TICInputSelector_Off = 33004u,
			TICInputSelector_VolumeFlow = 33122u,
			TICInputSelector_MassFlow = 32961u,
			TICInputSelector_StdVolumeFlow = 33093u
		}
	}
}
