/*
 * Wraps a subscription with two Begin/End pairs, one to set a subscription up and one to tear it
 * down. Each Begin creates an async call interactor from the caller's progress, completion
 * callback and state, starts the wrapped call through it, and returns that interactor as the
 * IAsyncResult. Each End recovers it with CheckAsyncResult, takes the result via EndXyz and then
 * disposes it.
 */
using System;
using Fdt.Communication;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    internal class SubscriptionInteractor : Interactor<ISubscription>, ISubscription
    {
        #region Methods

        /// <summary>
        /// The subscription callback is not given to CreateAsyncCallInteractor. It reaches the
        /// wrapped call only as an argument of BeginXyzPsa.
        /// </summary>
        public IAsyncResult BeginSubscriptionInitialization(SubscribeRequest request, ProgressCallback progress, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor asyncCallInteractor = this.InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPsa(this.WrappedObject.BeginSubscriptionInitialization, request, progress, subscriptionCallback, callback, asyncState);
            return asyncCallInteractor;
        }

        public SubscribeResponse EndSubscriptionInitialization(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
            SubscribeResponse result = asyncCallInteractor.EndXyz(this.WrappedObject.EndSubscriptionInitialization);
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// Termination takes no subscription callback, so it uses BeginXyzPa with the request,
        /// progress, completion callback and state.
        /// </summary>
        public IAsyncResult BeginSubscriptionTermination(UnsubscribeRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor asyncCallInteractor = this.InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(this.WrappedObject.BeginSubscriptionTermination, request, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// The handle must be the interactor returned by BeginSubscriptionTermination, because
        /// CheckAsyncResult recovers it before EndXyz reads the response.
        /// </summary>
        public UnsubscribeResponse EndSubscriptionTermination(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
            UnsubscribeResponse result = asyncCallInteractor.EndXyz(this.WrappedObject.EndSubscriptionTermination);
            asyncCallInteractor.Dispose();
            return result;
        }

        #endregion

        #region Event Methods

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion
    }
}
