/*
 * Passes process-image validation cancel and end calls to m_fdt3ProcessImageValidation.
 * EndValidateProcessImage returns the wrapped boolean result unchanged.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3ProcessImageValidationAdapter : IProcessImageValidation
	{
		public void CancelValidateProcessImage(IAsyncResult ar)
		{
			m_fdt3ProcessImageValidation.CancelValidateProcessImage(ar);
		}

		public bool EndValidateProcessImage(IAsyncResult ar)
		{
			return m_fdt3ProcessImageValidation.EndValidateProcessImage(ar);
		}
	}
}
