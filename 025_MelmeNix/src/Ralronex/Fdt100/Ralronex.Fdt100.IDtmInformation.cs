using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

#pragma warning disable

namespace Ralronex.Fdt100
{
	/// <summary>
	/// Reads information about the internal state of the DTM.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("036D147F-387B-11D4-86E1-00E0987270B9")]
	public interface IDtmInformation
	{
		/// <summary>
		/// Retrieves information about the internal state of the DTM.
		/// </summary>
		/// <returns>Internal state of the DTM in XML format</returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(1)][return: MarshalAs(UnmanagedType.BStr)]
		string GetInformation();
	}
}

#pragma warning restore
