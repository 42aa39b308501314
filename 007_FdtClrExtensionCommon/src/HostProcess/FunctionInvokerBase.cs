using System;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// Keeps the result or the exception of a function so the calling thread can read it, or
    /// rethrow it, after execution returns.
    /// </summary>
    internal abstract class FunctionInvokerBase
    {
        protected Exception Exception { get; set; }

        protected object ReturnValue { get; set; }

        public abstract void ExecuteFunction();

        public TReturnValue GetReturnValue<TReturnValue>()
        {
            if (Exception != null)
                throw Exception;

            return (TReturnValue)ReturnValue;
        }
    }
}
