/*
 * Provides the temperature sensor type choices, No and PT1000, as a new two-entry EnumItemsList on
 * each GetList call.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class TemperaturSensorType_ENUM16 : IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)TemperaturSensorType_ENUM16_List.TemperaturSensorType_No, new LocalizedString("DeviceModelResources", "No", "d3e5e701-09cf-c457-78a0-5e7e734d55a9", "No", "-")),
				new EnumListItem(1, (uint)TemperaturSensorType_ENUM16_List.TemperaturSensorType_PT1000, new LocalizedString("DeviceModelResources", "PT1000", "d3e5e9e5-dab1-8587-d7f0-b2afa37d85a9", "PT1000", "no description available"))
			});
		}

		/// <summary>
		/// No, at position 0, carries the code 32979 and PT1000 carries 582, so the code for no
		/// sensor is not zero and is not the lower one.
		/// </summary>
		public enum TemperaturSensorType_ENUM16_List : uint
		{
			TemperaturSensorType_No = 32979u,
			TemperaturSensorType_PT1000 = 582u
		}
	}
}
