/*
 * Wraps an IDtm3 so it can be used as an IDtm and an IDtm2, building on DtmAdapter.
 */
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class Dtm2Adapter : DtmAdapter, Fdt.Dtm.IDtm, Fdt.Dtm.IDtm2
    {
        public Dtm2Adapter(Fdt.Dtm.IDtm3 dtm3) : base(dtm3)
        {
            adaptedInterface = dtm3;
        }
    }
}
