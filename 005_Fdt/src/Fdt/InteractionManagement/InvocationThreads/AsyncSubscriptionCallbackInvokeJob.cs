/*
 * Delivers a transaction response to a subscription callback interactor as a deferred job. The
 * constructor keeps both the interactor and the response. DoExecute passes that same stored
 * response to SignalAsyncSubscription, so each job forwards exactly one response.
 */
using Fdt.Communication;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.InvocationThreads
{
    // ReSharper disable UnusedType.Global
    internal class AsyncSubscriptionCallbackInvokeJob : IInvokeJob
    {
        public AsyncSubscriptionCallbackInvokeJob(ISubscriptionCallbackInteractor subscriptionCallbackInteractor,
            TransactionResponse transcationInfo)
        {
            _subscriptionCallbackInteractor = subscriptionCallbackInteractor;
            // The constructor parameter transcationInfo is stored in _transactionInfo.
            _transactionInfo = transcationInfo;
        }

        #region IInvokeJob Members

        public void DoExecute()
        {
            _subscriptionCallbackInteractor.SignalAsyncSubscription(_transactionInfo);
        }
        #endregion

        #region Fields

        private readonly ISubscriptionCallbackInteractor _subscriptionCallbackInteractor;
        private readonly TransactionResponse _transactionInfo;

        #endregion
    }
}
