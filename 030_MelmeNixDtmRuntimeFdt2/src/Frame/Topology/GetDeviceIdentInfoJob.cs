/*
 * Synchronous job that asks the DTM catalog for device identification entries matching one id and
 * bus protocol. The catalog is cast to its FDT 2 interface for this query, and the returned array
 * is wrapped in an FdtList. The catalog proxy passed in is owned by the job and disposed in
 * Cleanup.
 */
using System;
using Fdt;
using Fdt.Dtm;
using JetBrains.Annotations;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetDeviceIdentInfoJob : SynchronousCallbackJob
    {
        private readonly Guid gsdId;
        private readonly BusProtocol busProtocol;
        /// <summary>
        /// Not readonly because Cleanup disposes the proxy and clears the field.
        /// </summary>
        private ICatalogProxy catalogProxy;

        public GetDeviceIdentInfoJob(IBaseAspects aspects, ICatalogProxy proxy, Guid id, BusProtocol protocol)
            : base(aspects)
        {
            catalogProxy = proxy;
            gsdId = id;
            busProtocol = protocol;
        }

        protected override void Cleanup()
        {
            catalogProxy.Dispose();
            catalogProxy = null;
        }

        protected override object ExecuteImpl()
        {
            // The cast requires the catalog behind the proxy to implement IDtmCatalogFdt2; any
            // other catalog makes this line throw InvalidCastException.
            DeviceIdentInfo[] infos = ((IDtmCatalogFdt2)catalogProxy.Catalog).DeviceIdentInfoByProtocolQuery(gsdId, busProtocol);
            FdtList<DeviceIdentInfo> resultInfos = new FdtList<DeviceIdentInfo>();
            resultInfos.AddRange(infos);
            return resultInfos.GetValidList();
        }
    }
}
