/*
 * Supplies a single-entry choice list. Position 0 carries code 33122 with the VolumeFlow label,
 * the same code the frequency input selector uses for volume flow. The nested uint enum holds that
 * one value.
 */
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class InputSelectorFlow_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			var myEnumList = new EnumItemsList(new IEnumListItem[] {
				
				new EnumListItem(0, 33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "296e5f7a-07b7-b2e7-f904-87eadcdab1f7", "Volume flow", "no description available")),
			}
			);
			return myEnumList;
		}

        public enum InputSelectorFlow_ENUM16_List : uint
        {
            InputSelectorFlow_VolumeFlow = 33122,  // 0x00008162
        }
	}
}
