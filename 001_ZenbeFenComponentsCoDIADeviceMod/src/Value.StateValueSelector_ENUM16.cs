/*
 * Supplies a two-item list (empty pipe detection, low flow cut off), rebuilt on each GetList call.
 * The nested enum names both codes in list order.
 */
using System.Collections.Generic;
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
	public class StateValueSelector_ENUM16
		: IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			EnumItemsList eddBitItems;
			// Only the second entry carries its own description text; the first has "no
			// description available". Codes 32896 and 200 come from the two separate ranges seen
			// across these providers.
			IEnumListItem[] enumItems = new IEnumListItem[] {
				new EnumListItem(0, 32896, new LocalizedString("DeviceModelResources", "EmptyPipeDetection", "1d3a365a-565d-b8cb-f1ee-b9e2daabc201", "Empty pipe detection", "no description available")),
				new EnumListItem(1, 200, new LocalizedString("DeviceModelResources", "LowFlowCutoff", "25ccc0f0-edf0-bf9d-e40e-c7b5eadbccf2", "Low flow cut off", "List element for Low Flow Cutoff")),
			};
			eddBitItems = new EnumItemsList(enumItems);
			return eddBitItems;
		}
		
		/// <summary>
		/// The member names abbreviate the list keys (EPD for EmptyPipeDetection, LFC for
		/// LowFlowCutoff). Each value equals the code of the list entry at the same position.
		/// </summary>
		public enum StateValueSelector_ENUM16_List:uint
		{
			StateValueSelector_EPD = 32896,
			StateValueSelector_LFC = 200,
		}
	}
}
