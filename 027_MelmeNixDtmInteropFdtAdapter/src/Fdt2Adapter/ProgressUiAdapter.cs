/*
 * Disposal goes to ov, which must implement IDisposable or the cast throws InvalidCastException.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ProgressUiAdapter : IDisposable, Fdt.Frame.Ui.IProgressUi
    {
        public void Dispose()
        {
            ((IDisposable)ov).Dispose();
        }
    }
}
