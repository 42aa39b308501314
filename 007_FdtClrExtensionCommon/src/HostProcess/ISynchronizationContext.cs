using System;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// Runs delegates on the host process's GUI thread: Post queues and returns, Send waits for
    /// the result and rethrows what the delegate threw.
    /// </summary>
    internal interface ISynchronizationContext
    {
        void Post(Action action);

        void Post<T1>(Action<T1> action, T1 parameter);

        void Send(Action action);

        TReturnValue Send<TReturnValue>(Func<TReturnValue> function);

        TReturnValue Send<T1, TReturnValue>(Func<T1, TReturnValue> function, T1 parameter1);

        TReturnValue Send<T1, T2, TReturnValue>(Func<T1, T2, TReturnValue> function, T1 parameter1, T2 parameter2);

        TReturnValue Send<T1, T2, T3, TReturnValue>(Func<T1, T2, T3, TReturnValue> function, T1 parameter1, T2 parameter2, T3 parameter3);
    }
}
