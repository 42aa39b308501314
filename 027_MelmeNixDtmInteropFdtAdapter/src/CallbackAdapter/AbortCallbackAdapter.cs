/*
 * Wraps FDT 2.0 abort and cancel delegates, keeping the supplied delegate in a field and handing
 * out a new delegate that routes calls through the adapter.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter
{
    #region FDT 2.0
    partial class AbortCallbackAdapter
    {
        public AbortCallbackAdapter(Fdt.Communication.AbortCallback abort)
        {
            this.abortCallback = abort;
        }

        public Fdt.Communication.AbortCallback AbortCallback
        {
            get
            {
                // The caller gets a delegate bound to this adapter's Abort method rather than the
                // wrapped abortCallback itself.
                return new Fdt.Communication.AbortCallback(this.Abort);
            }
        }
    }

    partial class CancelEventHandlerAdapter
    {
        public CancelEventHandlerAdapter(Fdt.Frame.Ui.CancelEventHandler cancel)
        {
            cancelEventHandler = cancel;
        }

        public Fdt.Frame.Ui.CancelEventHandler CancelEventHandler
        {
            get
            {
                // The lambda reads cancelEventHandler only when it is invoked, so it uses the
                // field's value at that moment.
                return new Fdt.Frame.Ui.CancelEventHandler(()=> cancelEventHandler.Invoke());
            }
        }
    }
    #endregion FDT 2.0
}
