/*
 * Lists the device types a DTM supports, as FDT3 type infos. The catalog is queried by DTM id, and
 * each device type of the first match goes through the runtime factory. Only FDT3 providers are
 * kept, and the list is filtered by Fdt3DatatypeHelper. The job owns the catalog proxy and
 * disposes it in CleanupImpl.
 */
using System;

using Fdt;
using Fdt.Dtm;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    internal class GetSupportedTypesJob : AsynchronousCallbackJob
    {
        private ICatalogProxy _catalogProxy;


        /// <summary>
        ///     The DTM info
        /// </summary>
        private readonly DtmInfo _dtmInfo;

        /// <summary>
        ///     The supported type infos
        /// </summary>
        private FdtList<TypeInfo> _supportedTypeInfos;

        public GetSupportedTypesJob(IBaseAspects baseAspects, Guid dtmSystemTag, ICatalogProxy catalog, DtmInfo dtmInfo)
            : base(baseAspects, dtmSystemTag)
        {
            _catalogProxy = catalog;
            _dtmInfo = dtmInfo;
        }

        protected override void ExecuteImpl()
        {
            // For example, an id of A1 gives the query DTM[id="A1"].
            var queryText = $@"DTM[id=""{_dtmInfo.Id}""]";
            var dtmInfoQuery = _catalogProxy.Catalog.DTMInfoQuery(queryText, string.Empty);
            // An empty result throws rather than returning an empty list; beyond it, only the
            // first match is read.
            if (dtmInfoQuery.Length == 0)
            {
                throw new FdtOperationFailedException("No DTMInfo found.");
            }

            var typeInfos = new FdtList<TypeInfo>();
            var elveLinFactory = base.IocContainer.Resolve<IDtmRuntimeFactoryFrameScope>(true);
            foreach (var deviceTypeInfo in dtmInfoQuery[0].DeviceTypes)
            {
                // A provider that is not ITypeInfoProviderFdt3 is skipped without error, so three
                // device types can yield two type infos.
                if (((IRuntimeFactory)elveLinFactory).CreateTypeInfoProvider(deviceTypeInfo) is ITypeInfoProviderFdt3 typeInfoProvider)
                {
                    typeInfos.Add(typeInfoProvider.Fdt3TypeInfo);
                }
            }

            _supportedTypeInfos = Fdt3DatatypeHelper.GetValidList(typeInfos);
        }

        protected override object GetResultImpl()
        {
            return _supportedTypeInfos;
        }

        protected override void CleanupImpl()
        {
            // The result list is not cleared here, so GetResultImpl still returns it after
            // cleanup.
            _catalogProxy.Dispose();
            _catalogProxy = null;
        }
    }
}
