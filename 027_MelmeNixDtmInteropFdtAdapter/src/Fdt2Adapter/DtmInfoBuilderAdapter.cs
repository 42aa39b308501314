/*
 * Adds StaticFunctions and Dispose to DtmInformationAdapter. The same infoBuilder is passed to the
 * base constructor and kept in iw, so both layers wrap one object.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using System;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmInfoBuilderAdapter : DtmInformationAdapter, IDisposable, IDtmInformation, IDtmInfoBuilder
    {
		public IStaticFunctionInformation StaticFunctions
		{
			get
			{
				if (ix == null)
				{
					// Wraps iw.StaticFunctions in a StaticFunctionInformationAdapter on the first
					// read, or caches null when iw has none.
					ix = new Lazy<IStaticFunctionInformation>(delegate
					{
						if (iw.StaticFunctions != null)
						{
							return new StaticFunctionInformationAdapter(iw.StaticFunctions);
						}
						return null;
					});
				}
				return ix.Value;
			}
		}
		public DtmInfoBuilderAdapter(IDtmInfoBuilder2 infoBuilder)
	       : base(infoBuilder)
		{
			iw = infoBuilder;
		}

	

		public void Dispose()
		{
			// Disposing forwards to iw; the cached StaticFunctions adapter stays in ix.
			iw.Dispose();
		}

	}
}
