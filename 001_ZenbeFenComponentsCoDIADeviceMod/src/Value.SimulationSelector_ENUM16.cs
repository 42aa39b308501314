/*
 * Supplies the seven quantities that can be chosen for simulation, starting with Off, as a
 * localized list rebuilt on every GetList call. The nested enum gives each code a name in matching
 * order. Codes come from two ranges, the 32xxx–33xxx block and the low 1xxx block.
 */
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Infrastructure.Localization;
using CoDIA.Services;
using CoDIA.Services.CommunicationSessions.MessageAuthorities;
using CoDIA.Services.Extension.EDDDataObjects;
using CoDIA.Services.Extension.EDDDataObjects.Value;
using CoDIA.Services.Messages;
using CoDIA.Services.Messages.Contracts.Codia;
using CoDIA.Services.Messages.Contracts.DataObjects.List;
using CoDIA.Services.Messages.Contracts.Session;
using CoDIA.Services.Messages.Utils.MessageBuilders;
using CoDIA.Services.Messages.Utils.MessageProcessor;
using CoDIA.Services.Responses.DataObjects.List;
using CoDIA.Infrastructure;
using CoDIA.Extension.DataTypes;
using CoDIA.BasicDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public class SimulationSelector_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// The Temperature entry uses code 33101, while another provider in this namespace
			// gives its Temperature item code 164 under the same key. The key alone does not
			// identify a code. This entry is also the only one here whose last argument is "-".
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 33004, new LocalizedString("DeviceModelResources", "Off", "c2f3ee04-ede1-b757-789e-507275675298", "Off", "no description available")),
				new EnumListItem(1, 33122, new LocalizedString("DeviceModelResources", "VolumeFlow", "2f436189-83e0-97c3-e716-afc8e4d3c706", "Volume flow", "no description available")),
				new EnumListItem(2, 32961, new LocalizedString("DeviceModelResources", "MassFlow", "38eefb18-e4e7-c0ce-d7eb-b1e5e8adbe08", "Mass flow", "no description available")),
				new EnumListItem(3, 33093, new LocalizedString("DeviceModelResources", "CorrectedVolumeFlow", "b074525e-824d-2b1b-4d51-324f520d0277", "Corrected volume flow", "no description available")),
				new EnumListItem(4, 1132, new LocalizedString("DeviceModelResources", "Conductivity", "1b725a7d-7d55-2f35-6808-c4ebd4aac107", "Conductivity", "no description available")),
				new EnumListItem(5, 1407, new LocalizedString("DeviceModelResources", "CorrectedConductivity", "8fe1c801-e0b2-72a2-b8c8-9e444e421a50", "Corrected conductivity", "no description available")),
				new EnumListItem(6, 33101, new LocalizedString("DeviceModelResources", "Temperature", "2d655789-7960-18cb-ed11-b5d1c9ccbf09", "Temperature", "-")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// Keep each value equal to the code at the same list position; the class does not
		/// cross-check them.
		/// </summary>
		public enum SimulationSelector_ENUM16_List:uint
		{
			SimulationSelector_Off = 33004,
			SimulationSelector_VolumeFlow = 33122,
			SimulationSelector_MassFlow = 32961,
			/// <summary>
			/// This member pairs with resource key CorrectedVolumeFlow, so the names do not match;
			/// code 33093 is the shared value.
			/// </summary>
			SimulationSelector_StdVolumeFlow = 33093,
			SimulationSelector_Conductivity = 1132,
			SimulationSelector_CorrectedConductivity = 1407,
			SimulationSelector_Temperature = 33101,
		}
	}
}
