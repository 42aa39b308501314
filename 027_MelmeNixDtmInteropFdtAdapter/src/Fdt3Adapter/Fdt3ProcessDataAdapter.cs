/*
 * Forwards process-data requests to m_fdt3ProcessData. BeginGetProcessData starts an asynchronous
 * read for a component id. SetIOSignalInfo passes a device's signal group, name and direction
 * unchanged.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using Fdt.Datatypes.Network;
using Fdt.Dtm.IO;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3ProcessDataAdapter : IProcessData
	{
		public IAsyncResult BeginGetProcessData(Guid compId, AsyncCallback callback, object state)
		{
			return m_fdt3ProcessData.BeginGetProcessData(compId, callback, state);
		}

		public void SetIOSignalInfo(Guid deviceId, string fdtGroup, string signalName, bool isOutput)
		{
			m_fdt3ProcessData.SetIOSignalInfo(deviceId, fdtGroup, signalName, isOutput);
		}
	}
}
