using System;
using System.Threading;
using Fdt;

namespace MelmeNix.Runtime.DbAdapterConverter
{
    /// <summary>
    /// Represents an asynchronous convert call, which might be in progress.
    /// </summary>
    internal class ConvertAsyncResult : IAsyncResult
    {
        /// <summary>
        /// The wait handle starts unsignalled and is set only by SetComplete.
        /// </summary>
        public ConvertAsyncResult(object asyncState, ProgressCallback progress, AsyncCallback callback)
        {
            this.AsyncState = asyncState;
            // A ManualResetEvent stays set, so EndConvert returns at once if called after
            // completion.
            this.AsyncWaitHandle = new ManualResetEvent(false);
            this.Progress = progress;
            this.AsyncCallback = callback;
        }

        /// <summary>
        /// A read only property that returns an object that contains information about the asynchronous operation.
        /// </summary>
        public object AsyncState { get;	 private set; }

        /// <summary>
        /// A read only property that gets a WaitHandle that is used to wait for an asynchronous message to complete.
        /// </summary>
        public System.Threading.WaitHandle AsyncWaitHandle { get;  private set; }

        /// <summary>
        /// Tells whether the async call was completed synchronously.
        /// </summary>
        public bool CompletedSynchronously { get; set; }

        /// <summary>
        /// Tells whether the async call was completed.
        /// </summary>
        public bool IsCompleted
        {
            // Set by the converter before the wait handle is signalled.
            get; set;
        }

        /// <summary>
        /// Gets whether the convert is canceled.
        /// </summary>
        public bool Canceled { get; set; }

        /// <summary>
        /// A read only property that returns the AsyncCallback.
        /// </summary>
        public AsyncCallback AsyncCallback { get; private set; }

        public ProgressCallback Progress { get; private set; }

        /// <summary>
        /// Meaningful only after the wait handle has been signalled.
        /// </summary>
        public bool Success { get;  set; }
    }
}
