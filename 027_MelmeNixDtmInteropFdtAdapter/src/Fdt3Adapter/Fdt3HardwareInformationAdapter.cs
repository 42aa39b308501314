/*
 * Forwards hardware-scan calls to m_fdt3HardwareInformation. BeginHardwareScan wraps the progress
 * callback with CallbackAdapterFactory.Wrap and passes the completion callback and state
 * unchanged. CancelHardwareScan hands the IAsyncResult from that call back to the wrapped object.
 */
using System;
using Fdt.Datatypes;
using Fdt.Dtm.Exceptions;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt.Dtm;

using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3HardwareInformationAdapter : IHardwareInformation
	{
		public IAsyncResult BeginHardwareScan(Guid compId, ProgressCallback progressCallback, AsyncCallback callback, object state)
		{
			return m_fdt3HardwareInformation.BeginHardwareScan(compId, CallbackAdapterFactory.Wrap(progressCallback), callback, state);
		}

		public void CancelHardwareScan(IAsyncResult ar)
		{
			m_fdt3HardwareInformation.CancelHardwareScan(ar);
		}
	}
}
