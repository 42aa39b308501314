/*
 * Builds a DtmAdapter over an IDtm3 object and also keeps that same reference in its own field.
 */
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class Dtm2Adapter : DtmAdapter, IDtm2
    {
        public Dtm2Adapter(IDtm3 externalDtm) : base(externalDtm)
        {
            _externalDtm3 = externalDtm;
        }
        
    }
}
