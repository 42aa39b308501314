/*
 * Looks up one DTM in the catalog by its Id and returns the FDT 2.x type infos of its device
 * types. The Id is quoted into a where-clause for DTMInfoQuery, and only the first matching entry
 * is used. A missing DTM raises FdtOperationFailedException. ExecuteImpl stores the result,
 * GetResultImpl hands it out, and CleanupImpl disposes the catalog proxy the job was given.
 */
using System;
using System.Linq;

using Fdt;
using Fdt.Dtm;

using DTMCatalogData;

using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>A job to get the FDT 2.x device types supported by the given DTM from the catalog.</summary>
    internal class GetSupportedTypesJob : AsynchronousCallbackJob
    {
        #region Fields

        private CatalogProxy                 _catalogProxy;
        private readonly DtmInfo             _dtmInfo;

        private FdtList<TypeInfo>            _result;

        #endregion

        #region Ctor

        public GetSupportedTypesJob(BaseAspects baseAspects, System.Guid ownerDtmSystemTag, CatalogProxy catalogProxy, DtmInfo dtmInfo) : base(baseAspects, ownerDtmSystemTag)
        {
            _catalogProxy       = catalogProxy;
            _dtmInfo            = dtmInfo;
        }

        #endregion

        #region Job

        protected override void  ExecuteImpl()
        {
            // Single quotes are doubled so the Id stays inside the quoted literal. For example, an
            // Id a'b becomes a''b and the filter reads Id = 'a''b'.
            string id = $"{_dtmInfo.Id}".Replace("'", "''");
            string where = $"Id = '{id}'";
            DtmInfoEntry[] dtmInfoEntries = _catalogProxy.Catalog.DTMInfoQuery(where, string.Empty);

            if (dtmInfoEntries.Length == 0)
            {
                throw new FdtOperationFailedException("Could not find the specified DTM in catalog.");
            }

            FdtList<TypeInfo> result = new FdtList<TypeInfo>();


            foreach (var dtmInfoEntry in dtmInfoEntries[0].DeviceTypes)
            {
                TypeInfoProvider provider = TypeInfoProvider.Create(dtmInfoEntry);

                // Device types whose provider is not an Fdt2TypeInfoProvider are skipped. A DTM
                // with only non-2.x device types therefore yields an empty list.
                if (provider is Fdt2TypeInfoProvider fdt2Provider)
                {
                    result.Add(fdt2Provider.Fdt2TypeInfo);
                }
            }

            _result = FdtDatatypeHelper.GetValidList<TypeInfo>(result);
        }

        protected override object GetResultImpl()
        {
            return _result;
        }

        protected override void CleanupImpl()
        {
            _catalogProxy.Dispose();
            _catalogProxy = null;
        }

        #endregion

    }
}
