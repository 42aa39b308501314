// Stand-in for the FDT 3 common components: result of an asynchronous operation (its value, its error, or cancelled).
using System;

namespace Fdt
{
    public class AsyncOperationResult<T>
    {
        /// <summary>The operation was cancelled.</summary>
        public AsyncOperationResult()
        {
            IsCancelled = true;
        }

        /// <summary>The operation succeeded with this result.</summary>
        public AsyncOperationResult(T result)
        {
            Result = result;
        }

        /// <summary>The operation failed.</summary>
        public AsyncOperationResult(Exception error)
        {
            Error = error;
        }

        public T Result { get; private set; }

        public Exception Error { get; private set; }

        public bool IsCancelled { get; private set; }

        public bool IsSucceeded
        {
            get { return !IsCancelled && Error == null; }
        }
    }
}
