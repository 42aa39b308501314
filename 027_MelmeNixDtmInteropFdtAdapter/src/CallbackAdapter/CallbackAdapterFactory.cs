using Fdt.Frame.Ui;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter
{
    /// <summary>
    /// Wraps callbacks that are handed from one side of the adapter to the other.
    /// </summary>
    public static class CallbackAdapterFactory
    {
        /// <summary>
        /// Wraps a cancel callback; null stays null (no Cancel button).
        /// </summary>
        public static CancelEventHandler Wrap(CancelEventHandler cancel)
        {
            return cancel == null ? null : new CancelEventHandlerAdapter(cancel).CancelEventHandler;
        }
    }
}
