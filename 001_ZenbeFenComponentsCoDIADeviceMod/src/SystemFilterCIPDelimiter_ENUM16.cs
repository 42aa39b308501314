/*
 * Provides three delimiter levels, Standard, Medium and Strong. GetList returns them as a new
 * EnumItemsList on each call, pairing positions 0 to 2 with the codes of the nested enum.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class SystemFilterCIPDelimiter_ENUM16 : IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)SystemFilterCIPDelimiter_ENUM16_List.SystemFilterCIPDelimiter_Standard, new LocalizedString("DeviceModelResources", "Standard", "54517740-724a-0fdd-e6e3-98c0b7c1bbfb", "Standard", "-")),
				new EnumListItem(1, (uint)SystemFilterCIPDelimiter_ENUM16_List.SystemFilterCIPDelimiter_Medium, new LocalizedString("DeviceModelResources", "Medium", "496576db-11d7-a4ce-e9de-a9cca4aac10d", "Medium", "no description available")),
				new EnumListItem(2, (uint)SystemFilterCIPDelimiter_ENUM16_List.SystemFilterCIPDelimiter_Strong, new LocalizedString("DeviceModelResources", "Strong", "4f5e70db-11d7-aadd-f7e4-a2c6a4b0d01b", "Strong", "no description available"))
			});
		}

		/// <summary>
		/// The codes are not ordered like the levels: Standard is 33106, while Medium and Strong
		/// are 616 and 960. Comparing codes therefore does not rank the levels, and position 0
		/// carries the largest code.
		/// </summary>
		public enum SystemFilterCIPDelimiter_ENUM16_List : uint
		{
			SystemFilterCIPDelimiter_Standard = 33106u,
			SystemFilterCIPDelimiter_Medium = 616u,
			SystemFilterCIPDelimiter_Strong = 960u
		}
	}
}
