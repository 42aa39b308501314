using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Ralronex.Fdt100;

#pragma warning disable

namespace Ralronex.Fdt100
{
	/// <summary>
	/// Interface for a communication channel of a DTM.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("036D1489-387B-11D4-86E1-00E0987270B9")]
	public interface IDtmChannel
	{
		/// <summary>
		/// Retrieves a list of channel objects.
		/// Is called by the FdtManager for requesting a list of <b>IFdtChannel</b> instances, which refer to the communication
		/// channels of a DTM.
		/// </summary>
		/// <returns>
		/// Returns <b>IFdtChannelCollection</b> object.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(1)][return: MarshalAs(UnmanagedType.Interface)]
		IFdtChannelCollection GetChannels();
	}
}

#pragma warning restore
