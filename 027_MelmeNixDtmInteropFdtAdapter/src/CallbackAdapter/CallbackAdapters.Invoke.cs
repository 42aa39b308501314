using Fdt;
using Fdt.Communication;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter
{
    // The halves of the callback adapters that hold the wrapped callback and forward each call to it.
    internal partial class AbortCallbackAdapter
    {
        private readonly AbortCallback abortCallback;

        private void Abort(AbortMessage abortMessage)
        {
            abortCallback?.Invoke(abortMessage);
        }
    }

    internal partial class CancelEventHandlerAdapter
    {
        private readonly Fdt.Frame.Ui.CancelEventHandler cancelEventHandler;
    }

    internal partial class ProgressCallbackAdapter
    {
        private readonly ProgressCallback progress;

        private void Progress(ProgressInfo progressInfo, object asyncState)
        {
            progress?.Invoke(progressInfo, asyncState);
        }
    }
}
