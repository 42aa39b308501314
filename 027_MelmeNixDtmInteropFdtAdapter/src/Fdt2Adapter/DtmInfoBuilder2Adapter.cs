/*
 * Extends DtmInfoBuilderAdapter with a DtmAssemblyInfo facet that is built lazily from it. It also
 * adds a Dispose that disposes it.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using System;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmInfoBuilder2Adapter : DtmInfoBuilderAdapter, IDisposable, IDtmInformation, IDtmInfoBuilder2, IDtmInfoBuilder
    {
        public IDtmAssemblyInfo DtmAssemblyInfo {
			get
			{
				// The adapter, or null when it has no DtmAssemblyInfo, is created on the first
				// read and returned unchanged on every later read.
				if (iu == null)
				{
					iu = new Lazy<IDtmAssemblyInfo>(delegate
					{
						if (it.DtmAssemblyInfo != null)
						{
							return new DtmAssemblyInfoAdapter(it.DtmAssemblyInfo);
						}
						return null;
					});
				}
				return iu.Value;
			}
		}

		/// <summary>
		/// Disposes only it. The base class's Dispose, which disposes iw, is a separate method and
		/// is not called from here.
		/// </summary>
		public void Dispose()
		{
			it.Dispose();
		}
	
	}
}
