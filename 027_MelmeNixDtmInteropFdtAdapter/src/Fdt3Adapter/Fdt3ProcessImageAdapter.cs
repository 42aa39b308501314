/*
 * Forwards process-image calls to m_fdt3ProcessImage. BeginGetProcessImageInfo wraps the progress
 * callback with CallbackAdapterFactory.Wrap. The IAsyncResult it returns is what
 * CancelGetProcessImageInfo takes back. SetIOSignalInfo and EndSetProcessImageInfo pass their
 * arguments through as given.
 */
using System;
using System.Xml.Serialization;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt.Dtm;
using Fdt.Dtm.ProcessImage;
using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3ProcessImageAdapter : IProcessImage
	{
		public IAsyncResult BeginGetProcessImageInfo(string fdtGroup, ProgressCallback progressCallback, AsyncCallback callback, object state)
		{
			return m_fdt3ProcessImage.BeginGetProcessImageInfo(fdtGroup, CallbackAdapterFactory.Wrap(progressCallback), callback, state);
		}

		public void CancelGetProcessImageInfo(IAsyncResult ar)
		{
			m_fdt3ProcessImage.CancelGetProcessImageInfo(ar);
		}

		/// <summary>
		/// No device id is passed; the signal is named only by group, name and output flag.
		/// </summary>
		public void SetIOSignalInfo(string fdtGroup, string signalName, bool isOutput)
		{
			m_fdt3ProcessImage.SetIOSignalInfo(fdtGroup, signalName, isOutput);
		}

		public void EndSetProcessImageInfo(IAsyncResult ar)
		{
			m_fdt3ProcessImage.EndSetProcessImageInfo(ar);
		}
	}
}
