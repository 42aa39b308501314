/*
 * Asynchronous job that lists the device types a DTM supports. It queries the catalog for the
 * DTM's info entry, fails with FdtOperationFailedException if none is found, and maps the device
 * types of the first match to FDT 2 TypeInfo objects through providers from the frame-scope
 * factory. The result is kept for GetResultImpl, and the catalog proxy is disposed in CleanupImpl.
 */
using System;
using System.Globalization;
using Fdt;
using Fdt.Dtm;
using JetBrains.Annotations;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetSupportedTypesJob : AsynchronousCallbackJob
    {
        private ICatalogProxy catalogProxy;
        private readonly DtmInfo dtmInfo;
        private FdtList<TypeInfo> result;

        public GetSupportedTypesJob(IBaseAspects aspects, Guid gsdId, ICatalogProxy proxy, DtmInfo dtmInfo) 
            : base(aspects, gsdId)
        {
            this.catalogProxy = proxy;
            this.dtmInfo = dtmInfo;
        }

        protected override void ExecuteImpl()
        {
            // InvariantCulture keeps the query text independent of the current culture when the
            // DTM id is inserted into the query template.
            string query = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.TypeInfoIdQuery, dtmInfo.Id);

            IDtmInfoEntry[] dtmInfos = catalogProxy.Catalog.DTMInfoQuery(query, string.Empty);

            if (dtmInfos.Length == 0)
            {
                // Thrown inside the asynchronous execution, so it does not surface at the Begin
                // call.
                throw new FdtOperationFailedException(DtmRuntimeFdt2Resources.FdtOperationFailedExceptionDtmInfoNotInCatalog);
            }

            FdtList<TypeInfo> resultInfos = new FdtList<TypeInfo>();

            IDtmRuntimeFactoryFrameScope factory = IocContainer.Resolve<IDtmRuntimeFactoryFrameScope>();

            // Only the first matching catalog entry is used when the query returns several.
            foreach (IDeviceTypeInfoEntry entry in dtmInfos[0].DeviceTypes)
            {
                // Providers that do not implement ITypeInfoProviderFdt2 yield null from the "as"
                // cast and are skipped.
                ITypeInfoProviderFdt2 typeInfoProvider = factory.CreateTypeInfoProvider(entry) as ITypeInfoProviderFdt2;
                if (typeInfoProvider != null)
                {
                    resultInfos.Add(typeInfoProvider.Fdt2TypeInfo);
                }
            }

            result = resultInfos.GetValidList();
        }

        protected override object GetResultImpl()
        {
            return result;
        }

        protected override void CleanupImpl()
        {
            catalogProxy.Dispose();
            catalogProxy = null;
        }
    }
}
