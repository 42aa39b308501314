/*
 * Provides the temperature unit choices as a new EnumItemsList on each GetList call. The list has
 * four entries, each with a position from 0 to 3, the code of a nested enum member and a label
 * with the unit symbol, such as °C.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class Temperature_ENUM16 : IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)Temperature_ENUM16_List.Temperature_Celsius, new LocalizedString("DeviceModelResources", "Celsius", "cdc9fefd-1dea-cadc-7275-507b746251ac", "°C", "no description available")),
				new EnumListItem(1, (uint)Temperature_ENUM16_List.Temperature_Fahrenheit, new LocalizedString("DeviceModelResources", "Fahrenheit", "d3ef0ef0-efe2-bddb-d7e6-b4dcdcd24aa1", "°F", "no description available")),
				new EnumListItem(2, (uint)Temperature_ENUM16_List.Temperature_Kelvin, new LocalizedString("DeviceModelResources", "Kelvin", "b9eb0608-13ef-5569-727d-507b77624a98", "K", "no description available")),
				new EnumListItem(3, (uint)Temperature_ENUM16_List.Temperature_Rankine, new LocalizedString("DeviceModelResources", "Rankine", "cdd8fa00-15ea-c3ce-7284-4c7d6c624a9e", "°R", "no description available"))
			});
		}

		/// <summary>
		/// The codes run from 1000 to 1003 with Kelvin lowest, but Celsius is listed first.
		/// Position 0 therefore carries code 1001, and Kelvin sits at position 2 with code 1000.
		/// </summary>
		public enum Temperature_ENUM16_List : uint
		{
			Temperature_Celsius = 1001u,
			Temperature_Fahrenheit = 1002u,
			Temperature_Kelvin = 1000u,
			Temperature_Rankine = 1003u
		}
	}
}
