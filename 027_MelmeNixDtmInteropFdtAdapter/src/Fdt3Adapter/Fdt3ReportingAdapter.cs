/*
 * Forwards report generation to m_fdt3Reporting. BeginGenerateReport passes the report type id and
 * target file, wraps the progress callback with CallbackAdapterFactory.Wrap, and returns the
 * wrapped IAsyncResult. CancelGenerateReport and EndGenerateReport take that value back, and the
 * End call returns the wrapped object's string.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt;
using Fdt.Dtm.Exceptions;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3ReportingAdapter : IReporting
	{
		public IAsyncResult BeginGenerateReport(int typeId, Uri targetFile, ProgressCallback progressCallback, AsyncCallback callback, object state)
		{
			return m_fdt3Reporting.BeginGenerateReport(typeId, targetFile, CallbackAdapterFactory.Wrap(progressCallback), callback, state);
		}

		public void CancelGenerateReport(IAsyncResult ar)
		{
			m_fdt3Reporting.CancelGenerateReport(ar);
		}

		public string EndGenerateReport(IAsyncResult ar)
		{
			return m_fdt3Reporting.EndGenerateReport(ar);
		}
	}
}
