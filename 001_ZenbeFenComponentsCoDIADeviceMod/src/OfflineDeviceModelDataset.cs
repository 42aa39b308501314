/*
 * Declares a dataset type that extends the offline menu container and adds one public parameter
 * container, built without container attributes.
 */
using CoDIA.Extension.Frameworks.DataObjects.Custom;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Framework.Helpers;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.ProxySupport;
using CoDIA.Extension.Frameworks.EDDDataObjects.EDDDataObjects;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
  public class OfflineDeviceModelDataset : DatasetMasterOfflineMenuContainer {
    /// <summary>
    /// The field is readonly, so each dataset keeps the same parameter container for its whole
    /// lifetime.
    /// </summary>
    public readonly DatasetParameterContainer Parameters = new DatasetParameterContainer(global::CoDIA.Extension.Frameworks.DataObjects.DataObjects.Framework.CommonContainerAttrProviders.NoAttribute);
  }
}
