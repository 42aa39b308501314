/*
 * FDT 3 versions of the abort, cancel, progress and subscription adapters. Each constructor stores
 * the supplied delegate in a field. Each property then builds a new delegate aimed at one of the
 * adapter's own methods or at a lambda. Callers pass the property's delegate on in place of the
 * original, so every call goes through the adapter first.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter.Fdt3
{
    partial class Fdt3AbortCallbackAdapter
    {
        public Fdt3AbortCallbackAdapter(Fdt.Communication.AbortCallback abort)
        {
            this.abortCallback = abort;
        }

        public Fdt.Communication.AbortCallback AbortCallback
        {
            get
            {
                // Each read of this property builds a new delegate that is bound to this adapter's
                // Abort method.
                return new Fdt.Communication.AbortCallback(this.Abort);
            }
        }
    }

    partial class Fdt3CancelEventHandlerAdapter
    {
        public Fdt3CancelEventHandlerAdapter(Fdt.Frame.Ui.CancelEventHandler cancel)
        {
            cancelEventHandler = cancel;
        }

        public Fdt.Frame.Ui.CancelEventHandler CancelEventHandler
        {
            get
            {
                // The field is read only when the handler runs, not when the property is read.
                return new Fdt.Frame.Ui.CancelEventHandler(() => cancelEventHandler.Invoke());
            }
        }
    }

    partial class Fdt3ProgressCallbackAdapter
    {
        public Fdt3ProgressCallbackAdapter(Fdt.ProgressCallback progress)
        {
            this.progress = progress;
        }

        public Fdt.ProgressCallback ProgressCallback
        {
            get
            {
                // Progress reports reach this adapter's Progress method before they reach the
                // stored callback.
                return new Fdt.ProgressCallback(this.Progress);
            }
        }

    }

    partial class Fdt3ProgressCallbackAdapter<TOut, TIn>
    {
        /// <summary>
        /// The stored callback takes TIn values, while the delegate this class exposes takes TOut
        /// values.
        /// </summary>
        public Fdt3ProgressCallbackAdapter(Fdt.ProgressCallback<TIn> progress)
        {
            this.progress = progress;
        }

        public Fdt.ProgressCallback<TOut> ProgressCallback
        {
            get
            {
                // The exposed delegate is typed for TOut, so this.Progress is where TOut values
                // are passed on to the TIn callback.
                return new Fdt.ProgressCallback<TOut>(this.Progress);
            }
        }
    }

    partial class Fdt3SubscriptionCallbackAdapter
    {
        public Fdt3SubscriptionCallbackAdapter(Fdt.Communication.SubscriptionCallback subscriptionCallback)
        {
            this.subscriptionCallback = subscriptionCallback;
        }

        public Fdt.Communication.SubscriptionCallback SubscriptionCallback
        {
            get
            {
                // Subscription notifications go through CallBack, which has access to the wrapped
                // subscriptionCallback.
                return new Fdt.Communication.SubscriptionCallback(this.CallBack);
            }
        }
    }
}
