using System;
using Fdt.Communication;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.InvocationThreads
{
    /// <summary>
    /// The invocation thread of one or more loaded objects: callbacks and events of the objects are
    /// queued here and delivered on the thread, in the order they arrived.
    /// </summary>
    internal interface IInvokeJobHandler
    {
        void IncrementReferenceCounter();

        void DecrementReferenceCounter();

        void AddEventRaiseJob(IEventLogger eventLogger, Delegate[] invocationList, params Object[] objects);

        void AddAsyncCallbackJob(IAsyncCallInteractor asyncCallInteractor);

        void AddAsyncProgressJob(IAsyncCallInteractor asyncCallInteractor, ProgressInfo progressInfo);

        void AddAsyncProgressJob<T>(IAsyncCallInteractor asyncCallInteractor, ProgressInfo<T> progressInfo);

        void AddAsyncAbortJob(IAbortCallbackInteractor abortCallbackInteractor, AbortMessage abortMessage);

        void AddAsyncSubscriptionJob(ISubscriptionCallbackInteractor subscriptionCallbackInteractor, TransactionResponse transcationInfo);
    }
}
