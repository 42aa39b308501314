/*
 * Reads every DTM info entry from the catalog proxy and keeps only those whose FDT version marks
 * them as FDT 2.x. The kept DtmInfo objects are returned as a list validated by GetValidList.
 * Cleanup disposes the proxy, so it has to follow execution.
 */
using Fdt;
using Fdt.Dtm;
using DTMCatalogData;

using MelmeNix;
using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>A job to get the infos of all FDT 2.x DTMs in the catalog.</summary>
    internal class GetDtmInfoListJob : SynchronousCallbackJob
    {
        #region Fields

        private CatalogProxy                 _catalogProxy;

        #endregion

        #region Ctor

        public GetDtmInfoListJob(BaseAspects baseAspects, CatalogProxy catalogProxy) : base(baseAspects)
        {
            _catalogProxy       = catalogProxy;
        }

        #endregion

        #region Job

        protected override void Cleanup()
        {
            _catalogProxy.Dispose();
            _catalogProxy = null;
        }

        protected override object ExecuteImpl()
        {
            FdtList<DtmInfo> result = new FdtList<DtmInfo>();
            DtmInfoEntry[] dtmInfoEntries = _catalogProxy.AllDtmInfos;

            foreach (var dtmInfoEntry in dtmInfoEntries)
            {
                // Each entry's version is parsed into an FDTVersion and entries of other FDT
                // generations are skipped. A catalog with no 2.x DTMs therefore hands an empty
                // list to GetValidList.
                FDTVersion fdtVersion = new FDTVersion(dtmInfoEntry.FdtVersion); 

                if (fdtVersion.IsFdt2X)
                    result.Add(dtmInfoEntry.DtmInfo);
            }

            return FdtDatatypeHelper.GetValidList<DtmInfo>(result);
        }

        #endregion

    }
}
