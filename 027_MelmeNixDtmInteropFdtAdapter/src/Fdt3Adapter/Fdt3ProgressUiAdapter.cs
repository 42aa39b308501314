/*
 * Disposing this adapter disposes the wrapped progress UI, which must implement IDisposable.
 */
using System;
using Fdt.Frame.Ui;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3ProgressUiAdapter : IDisposable, IProgressUi
	{
		public void Dispose()
		{
			((IDisposable)m_fdt3ProgressUi).Dispose();
		}
	}
}
