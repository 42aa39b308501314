using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Ralronex.Fdt100;

#pragma warning disable

namespace Ralronex.Fdt100
{
	/// <summary>
	/// Interface for getting and setting a device's parameters.
	/// </summary>
	/// <remarks>
	/// The FDT parameters exchanged with a DTM are representated in XML with a schema defined by the FDT standard. 
	/// </remarks>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("036D147D-387B-11D4-86E1-00E0987270B9")]
	public interface IDtmParameter
	{
		/// <summary>
		/// Gets the parameter set identified by the given path.
		/// </summary>
		/// <param name="parameterPath">
		/// Is the parameter path of the parameter set to be returned.
		/// </param>
		/// <returns>
		/// Parameter set of the requested set maintained by the DTM.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(1)][return: MarshalAs(UnmanagedType.BStr)]
		string GetParameters([In][MarshalAs(UnmanagedType.BStr)] string parameterPath);
		/// <summary>
		/// Sets the specified parameter set.
		/// </summary>
		/// <param name="parameterPath">
		/// The parameter path of the parameter set to be set.
		/// </param>
		/// <param name="FdtXmlDocument">
		/// XML document with the parameters to be set.
		/// </param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the parameter set was successfully stored in the DTM, otherwise
		/// <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(2)]
		bool SetParameters([In][MarshalAs(UnmanagedType.BStr)] string parameterPath, [In][MarshalAs(UnmanagedType.BStr)] string FdtXmlDocument);
	}
}

#pragma warning restore
