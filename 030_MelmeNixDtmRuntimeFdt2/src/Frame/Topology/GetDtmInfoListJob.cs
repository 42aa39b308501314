/*
 * Synchronous job that builds the list of DTM infos from the catalog, keeping only entries whose
 * FDT version is 2.x. Those entries are cast to their FDT 2 form to read the DtmInfo. The job owns
 * the catalog proxy it receives and disposes it in Cleanup.
 */
using Fdt;
using Fdt.Dtm;
using JetBrains.Annotations;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetDtmInfoListJob : SynchronousCallbackJob
    {
        private ICatalogProxy catalogProxy;

        public GetDtmInfoListJob(IBaseAspects aspects, ICatalogProxy proxy)
            : base(aspects)
        {
            catalogProxy = proxy;
        }

        protected override void Cleanup()
        {
            catalogProxy.Dispose();
            catalogProxy = null;
        }
        
        protected override object ExecuteImpl()
        {
            FdtList<DtmInfo> dtmInfoList = new FdtList<DtmInfo>();

            foreach (IDtmInfoEntry entry in catalogProxy.AllDtmInfos)
            {
                // Entries of other FDT versions are skipped, so the cast on the next line only
                // meets 2.x entries.
                if (new FDTVersion(entry.FdtVersion).IsFdt2X)
                {
                    dtmInfoList.Add(((IDtmInfoEntryFdt2)entry).DtmInfoFdt2);
                }
            }

            return dtmInfoList.GetValidList();
        }
    }
}
