/*
 * Cancels a scan request by passing its IAsyncResult to m_fdt3Scanning.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CommunicationInt.NetworkStructure;
using MelmeNix.DtmInterop.FdtAdapter.ProxyAdapters.DeviceProxyAdapter;
using MelmeNix.DtmInterop.FdtAdapter.ProxyAdapters.EntryDeviceProxyAdapter;
using MelmeNix.DtmInterop.FdtAdapter.ProxyAdapters.NetworkProxyAdapter;
using Fdt.Communication;
using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3ScanningAdapter : IScanning
	{
		/// <summary>
		/// The IAsyncResult is neither checked nor translated here; the wrapped scanning object
		/// receives it exactly as given.
		/// </summary>
		public void CancelScanRequest(IAsyncResult ar)
		{
			m_fdt3Scanning.CancelScanRequest(ar);
		}
	}
}
