/*
 * Queries the catalog held by a CatalogProxy for the device identification infos matching a type
 * ID and bus category. It returns them as an FdtList passed through
 * FdtDatatypeHelper.GetValidList. Cleanup disposes the proxy handed to the constructor, so the job
 * owns that proxy.
 */
using System;

using Fdt;
using Fdt.Dtm;
using MelmeNix;

using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.ComponentImplementation.Utilities;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    internal class GetDeviceIdentInfoJob : SynchronousCallbackJob
    {
        private readonly Guid _typeId;
        private readonly BusCategory _busCategory;
        private CatalogProxy _catalogProxy;


        public GetDeviceIdentInfoJob(BaseAspects baseAspects, CatalogProxy catalogProxy, Guid typeId, BusCategory busCategory) : base (baseAspects)
        {
            _catalogProxy = catalogProxy;
            _typeId       = typeId;
            _busCategory  = busCategory;
        }

        /// <summary>
        /// _catalogProxy is null afterwards, so ExecuteImpl has to run before Cleanup.
        /// </summary>
        protected override void Cleanup()
        {
            _catalogProxy.Dispose();
            _catalogProxy = null;
        }

        protected override object ExecuteImpl()
        {
            DeviceIdentInfo[] allDevInfos = _catalogProxy.Catalog.DeviceIdentInfoByProtocolQuery(_typeId, _busCategory);
            var deviceIdentInfoList = new FdtList<DeviceIdentInfo>();
            deviceIdentInfoList.AddRange(allDevInfos);

            return FdtDatatypeHelper.GetValidList(deviceIdentInfoList);
        }
    }
}
