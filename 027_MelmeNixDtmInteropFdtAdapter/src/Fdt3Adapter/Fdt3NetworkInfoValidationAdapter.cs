/*
 * Passes network-info validation cancel and end calls to m_fdt3NetworkInfoValidation.
 * EndValidateNetworkInfo returns the wrapped object's boolean result unchanged.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using Fdt.Dtm;
using Fdt.Dtm.Network;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3NetworkInfoValidationAdapter : INetworkInfoValidation
	{
		public void CancelValidateNetworkInfo(IAsyncResult ar)
		{
			m_fdt3NetworkInfoValidation.CancelValidateNetworkInfo(ar);
		}

		public bool EndValidateNetworkInfo(IAsyncResult ar)
		{
			return m_fdt3NetworkInfoValidation.EndValidateNetworkInfo(ar);
		}
	}
}
