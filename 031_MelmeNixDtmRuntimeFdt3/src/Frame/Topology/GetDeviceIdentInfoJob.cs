/*
 * The catalog is queried through a proxy that this job disposes when it ends, so each job needs
 * its own proxy. If the catalog is not an IDtmCatalogFdt3, or its query returns null, the result
 * is null. Otherwise the array is wrapped in an FdtList and passed through GetValidList.
 */
using System;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// The device identifications of a device type for a protocol, from the catalog. (As the
    /// FDT 2 runtime's GetDeviceIdentInfoJob.)
    /// </summary>
    internal class GetDeviceIdentInfoJob : SynchronousCallbackJob
    {
        private readonly ICatalogProxy mCatalogProxy;
        private readonly Guid mTypeId;
        private readonly BusProtocol mProtocol;

        public GetDeviceIdentInfoJob(IBaseAspects baseAspects, ICatalogProxy catalogProxy, Guid typeId, BusProtocol protocol)
            : base(baseAspects)
        {
            mCatalogProxy = catalogProxy;
            mTypeId = typeId;
            mProtocol = protocol;
        }

        protected override object ExecuteImpl()
        {
            using (mCatalogProxy)
            {
                var catalog = mCatalogProxy.Catalog as IDtmCatalogFdt3;
                DeviceIdentInfo[] infos = catalog == null ? null : catalog.DeviceIdentInfoByProtocolQuery(mTypeId, mProtocol);
                return infos == null ? null : new FdtList<DeviceIdentInfo>(infos).GetValidList();
            }
        }
    }
}
