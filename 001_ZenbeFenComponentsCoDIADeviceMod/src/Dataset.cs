/*
 * Declares the device model's dataset class, which hands a newly created offline device model
 * dataset to its container base class.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.EDDs;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.Interfaces.Frameworks.DataObjects.Framework;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	[Dataset]
	public class Dataset : DataObjectContainerDatasetBase
	{
		/// <summary>
		/// Every instance builds its own offline dataset rather than sharing one.
		/// </summary>
		public Dataset()
			: base(new OfflineDeviceModelDataset(), 0)
		{
		}
	}
}
