/*
 * Implements IDtmAssemblyInfo without providing any data.
 */
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using System;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal class DtmAssemblyInfoAdapter : IDtmAssemblyInfo
    {
        /// <summary>
        /// Always throws NotSupportedException, so no user-interface assemblies are reported.
        /// </summary>
        public FdtList<AssemblyInfo> GetUserInterfaceAssemblies()
		{
			throw new NotSupportedException();
		}
	}
}
