/*
 * Each adapter's forward goes through a null-conditional invoke, so a null wrapped callback turns
 * the call into a no-op instead of throwing. The generic progress adapter also rebuilds the
 * progress info, converting its data from TOut to TIn on the way.
 */
using Fdt;
using Fdt.Communication;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter.Fdt3
{
    // The halves of the FDT 3 callback adapters that hold the wrapped callback and forward each call to it.
    internal partial class Fdt3AbortCallbackAdapter
    {
        private readonly AbortCallback abortCallback;

        private void Abort(AbortMessage abortMessage)
        {
            abortCallback?.Invoke(abortMessage);
        }
    }

    internal partial class Fdt3CancelEventHandlerAdapter
    {
        /// <summary>
        /// The global:: qualifier makes Fdt resolve from the root namespace rather than from any
        /// nearer namespace with that name.
        /// </summary>
        private readonly global::Fdt.Frame.Ui.CancelEventHandler cancelEventHandler;
    }

    internal partial class Fdt3ProgressCallbackAdapter
    {
        private readonly ProgressCallback progress;

        private void Progress(ProgressInfo progressInfo, object asyncState)
        {
            progress?.Invoke(progressInfo, asyncState);
        }
    }

    internal partial class Fdt3ProgressCallbackAdapter<TOut, TIn>
    {
        private readonly ProgressCallback<TIn> progress;

        private void Progress(ProgressInfo<TOut> progressInfo, object asyncState)
        {
            // The percentage is passed on unchanged. The data is cast through object, so the cast
            // throws InvalidCastException when its runtime value is not a TIn.
            progress?.Invoke(new ProgressInfo<TIn>(progressInfo.PercentComplete, (TIn)(object)progressInfo.Data), asyncState);
        }
    }

    internal partial class Fdt3SubscriptionCallbackAdapter
    {
        private readonly SubscriptionCallback subscriptionCallback;

        private void CallBack(TransactionResponse response)
        {
            subscriptionCallback?.Invoke(response);
        }
    }
}
