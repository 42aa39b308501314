/*
 * Offers a two-entry Stop/Start enumeration. GetList returns a new EnumItemsList in which Stop has
 * position 0 and Start has position 1.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class StopStart_ENUM8 : IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)StopStart_ENUM8_List.StopStart_Stop, new LocalizedString("DeviceModelResources", "ToStop", "dde49b91-a780-4257-87a1-5b6e55673eaf", "Stop", "no description available")),
				new EnumListItem(1, (uint)StopStart_ENUM8_List.StopStart_Start, new LocalizedString("DeviceModelResources", "Start", "e0e89b91-a780-4257-8793-5d83604b5f9c", "Start", "no description available"))
			});
		}

		/// <summary>
		/// No explicit values are given, so Stop is 0 and Start is 1, matching their positions.
		/// Reordering the members would swap their codes.
		/// </summary>
		public enum StopStart_ENUM8_List : uint
		{
			StopStart_Stop,
			StopStart_Start
		}
	}
}
