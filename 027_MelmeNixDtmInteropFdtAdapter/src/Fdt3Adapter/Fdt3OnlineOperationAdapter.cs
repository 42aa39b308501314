/*
 * Forwards device read, write and status operations to m_fdt3OnlineOperation in the
 * Begin/Cancel/End asynchronous pattern. Each Begin call wraps the progress callback with
 * CallbackAdapterFactory.Wrap and passes the completion callback and state unchanged. The
 * IAsyncResult it returns is the wrapped object's own, and Cancel and End pass such a value back
 * as given. SupportedTransfers is mapped to the local enum on every read.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

using Fdt.Dtm;
using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3OnlineOperationAdapter : IOnlineOperation
	{
		/// <summary>
		/// Not cached: each read queries the wrapped object and maps its value again.
		/// </summary>
		public SupportedTransfer SupportedTransfers
		{
			get
			{
				return DataMapper.MapValue<SupportedTransfer>(m_fdt3OnlineOperation.SupportedTransfers);
			}
		}

		public IAsyncResult BeginReadDataFromDevice(ProgressCallback progressCallback, AsyncCallback callback, object state)
		{
			return m_fdt3OnlineOperation.BeginReadDataFromDevice(CallbackAdapterFactory.Wrap(progressCallback), callback, state);
		}

		public void CancelReadDataFromDevice(IAsyncResult ar)
		{
			m_fdt3OnlineOperation.CancelReadDataFromDevice(ar);
		}

		public void EndReadDataFromDevice(IAsyncResult ar)
		{
			m_fdt3OnlineOperation.EndReadDataFromDevice(ar);
		}

		public IAsyncResult BeginWriteDataToDevice(ProgressCallback progressCallback, AsyncCallback callback, object state)
		{
			return m_fdt3OnlineOperation.BeginWriteDataToDevice(CallbackAdapterFactory.Wrap(progressCallback), callback, state);
		}

		public void CancelWriteDataToDevice(IAsyncResult ar)
		{
			m_fdt3OnlineOperation.CancelWriteDataToDevice(ar);
		}

		public void EndWriteDataToDevice(IAsyncResult ar)
		{
			m_fdt3OnlineOperation.EndWriteDataToDevice(ar);
		}

		public IAsyncResult BeginReadDeviceStatus(ProgressCallback progressCallback, AsyncCallback callback, object state)
		{
			return m_fdt3OnlineOperation.BeginReadDeviceStatus(CallbackAdapterFactory.Wrap(progressCallback), callback, state);
		}
	}
}
