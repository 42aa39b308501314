/*
 * All catalog entries are walked, and the FDT 3 DTM info is collected from each entry that
 * implements the FDT 3 entry interface and reports major version 3. The using block disposes the
 * catalog proxy even when the walk throws.
 */
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// The DTM infos of the catalog's FDT 3 DTMs. (As the FDT 2 runtime's GetDtmInfoListJob.)
    /// </summary>
    internal class GetDtmInfoListJob : SynchronousCallbackJob
    {
        private readonly ICatalogProxy mCatalogProxy;

        public GetDtmInfoListJob(IBaseAspects baseAspects, ICatalogProxy catalogProxy)
            : base(baseAspects)
        {
            mCatalogProxy = catalogProxy;
        }

        protected override object ExecuteImpl()
        {
            using (mCatalogProxy)
            {
                var dtmInfos = new FdtList<DtmInfo>();
                foreach (IDtmInfoEntry entry in mCatalogProxy.AllDtmInfos)
                {
                    var entryFdt3 = entry as IDtmInfoEntryFdt3;
                    // Both tests apply. An FDT 3 entry whose FdtVersion is null, or has another
                    // major version, is skipped.
                    if (entryFdt3 != null && entry.FdtVersion != null && entry.FdtVersion.Major == 3)
                    {
                        dtmInfos.Add(entryFdt3.DtmInfoFdt3);
                    }
                }

                return dtmInfos.GetValidList();
            }
        }
    }
}
