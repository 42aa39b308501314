using System;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame
{
    /// <summary>
    /// Interfaces that exposes callback queue features
    /// </summary>
    internal interface ICallbackQueue
    {
        /// <summary>
        /// Registers a callback to be invoked in a separate thread managed by the queue.
        /// </summary>
        /// <param name="callbackJob">The callback to register</param>
        /// <param name="asyncCallback">Optional status notification callback delegate.</param>
        /// <param name="asyncState">State object for status notification callback. Can be <code>null</code>.</param>
        /// <returns>Returns a <see cref="IAsyncResult"/> object.</returns>
        IAsyncResult AddJob(AsynchronousCallbackJob callbackJob, AsyncCallback asyncCallback, Object asyncState);

        /// <summary>
        /// Obtains the result the callback pushed in the queue returned.<para/>
        /// Blocks the caller until the operation has completed asynchronously
        /// </summary>
        /// <param name="asyncResult">Represents status or notification information that was provided for the callback to <see cref="AddJob"/>. Can be <code>null</code>.</param>
        /// <returns>In case of a successfully terminated callback delate, returns the value that it returned; otherwise <code>null</code></returns>
        object GetResult(IAsyncResult asyncResult);

        /// <summary>
        /// This hack detects whether there is a callback job for the given DTM (defined by its system Tag) in the job queue or being currently invoked in a separate thread by any other component.<para/>
        /// This should not be considered to be a good style that violates the encapsulation of implemented callback queues!
        /// </summary>
        /// <param name="dtmSystemTag">The system tag of a DTM to enquire its callback job status for</param>
        /// <returns><code>True</code> if any callback job associated with the DTM is active; otherwise <code>False</code></returns>
        bool HasRunningCallbackJob(Guid dtmSystemTag);

    }
}
