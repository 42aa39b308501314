/*
 * Declares a container type that adds no members and inherits all behavior from
 * DataObjectContainerBase.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class DatasetOfflineMenuContainer : DataObjectContainerBase
    {
    }
}
