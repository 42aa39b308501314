/*
 * Provides the corrected-volume unit choices for an enumeration parameter. GetList returns a new
 * EnumItemsList of eight entries, each pairing a position from 0 to 7, the uint code of a nested
 * enum member and a localized label with the unit text, such as Nm³.
 */
using CoDIA.Extension.EDDDataTypes.ListItem;
using CoDIA.Extension.EDDDataTypes.List;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Infrastructure.Localization;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{

	public class StdVolume_ENUM16 : IEDDEnumerationListProvider
	{
		public EnumItemsList GetList()
		{
			return new EnumItemsList(new IEnumListItem[]
			{
				new EnumListItem(0, (uint)StdVolume_ENUM16_List.StdVolume_NormalLiter, new LocalizedString("DeviceModelResources", "NormalLiter", "b903f2f3-12e3-afb3-eef0-c1e4d2b654a4", "Nl", "no description available")),
				new EnumListItem(1, (uint)StdVolume_ENUM16_List.StdVolume_NormalcubicMeter, new LocalizedString("DeviceModelResources", "NormalcubicMeter", "205d4458-7c4b-1a24-d014-caddcec7c308", "Nm³", "no description available")),
				new EnumListItem(2, (uint)StdVolume_ENUM16_List.StdVolume_StandardcubicMeter, new LocalizedString("DeviceModelResources", "StandardcubicMeter", "3c57607e-5240-1a0a-5f67-125ac3d8b3f4", "Sm³", "no description available")),
				new EnumListItem(3, (uint)StdVolume_ENUM16_List.StdVolume_StandardcubicFoot, new LocalizedString("DeviceModelResources", "StandardcubicFoot", "2e56726b-5244-f73b-565b-cdd4d0ceb006", "Sft³", "no description available")),
				new EnumListItem(4, (uint)StdVolume_ENUM16_List.StdVolume_UserCorrVolume, new LocalizedString("DeviceModelResources", "UserCorrVolume", "30727678-08d0-97cc-eb0a-a0c1e2dcb3f5", "UserCrVol.", "no description available")),
				new EnumListItem(5, (uint)StdVolume_ENUM16_List.StdVolume_SusGallon, new LocalizedString("DeviceModelResources", "SusGallon", "b3e30919-e9d2-aec3-f714-32706d645a9e", "Sgal (us)", "no description available")),
				new EnumListItem(6, (uint)StdVolume_ENUM16_List.StdVolume_SusBarrel, new LocalizedString("DeviceModelResources", "SusBarrel", "b3e30919-e4d2-b4c9-ed12-2d70736a509c", "Sbbl (us;liq.)", "no description available")),
				new EnumListItem(7, (uint)StdVolume_ENUM16_List.StdVolume_SimpGallon, new LocalizedString("DeviceModelResources", "SimpGallon", "c2efe60f-10e1-89b8-e80c-cac46264579f", "Sgal (imp)", "no description available"))
			});
		}

		/// <summary>
		/// The codes fall into two ranges: the normal, standard-metre and standard-foot units sit
		/// at 1053 and at 1573 to 1575, and the rest at 32852 and above. Positions follow
		/// declaration order, so the normal liter is position 0 even though its code 1574 is above
		/// the normal cubic meter's 1573.
		/// </summary>
		public enum StdVolume_ENUM16_List : uint
		{
			StdVolume_NormalLiter = 1574u,
			StdVolume_NormalcubicMeter = 1573u,
			StdVolume_StandardcubicMeter = 1575u,
			StdVolume_StandardcubicFoot = 1053u,
			StdVolume_UserCorrVolume = 32989u,
			/// <summary>
			/// The codes 32852, 32857 and 32862 sit just below the matching US gallon, US barrel
			/// and imperial gallon flow groups in StdVolumeFlow_ENUM16.
			/// </summary>
			StdVolume_SusGallon = 32852u,
			StdVolume_SusBarrel = 32857u,
			StdVolume_SimpGallon = 32862u
		}
	}
}
