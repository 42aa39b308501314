/*
 * Each Begin and End call of the subscription interface is forwarded as it is to the subscription
 * given to the constructor. Arguments, results and exceptions pass straight through, and no state
 * or checks are added.
 */
using System;
using Fdt;
using Fdt.Communication;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Proxies
{
    /// <summary>
    /// The ISubscription an FDT 3 DTM gets from a channel: every call goes to the channel's own subscription.
    /// </summary>
    internal class SubscriptionProxy : ISubscription
    {
        /// <summary>
        /// Set once in the constructor and never null. Each Begin/End pair has to reach this same
        /// object, because the IAsyncResult it returns is handed back to it.
        /// </summary>
        private readonly ISubscription mSubscription;

        public SubscriptionProxy(ISubscription subscription)
        {
            if (subscription == null)
            {
                throw new ArgumentNullException("subscription");
            }

            mSubscription = subscription;
        }

        public IAsyncResult BeginSubscriptionInitialization(SubscribeRequest request, ProgressCallback progress, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState)
        {
            return mSubscription.BeginSubscriptionInitialization(request, progress, subscriptionCallback, callback, asyncState);
        }

        public SubscribeResponse EndSubscriptionInitialization(IAsyncResult asyncResult)
        {
            return mSubscription.EndSubscriptionInitialization(asyncResult);
        }

        public IAsyncResult BeginSubscriptionTermination(UnsubscribeRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return mSubscription.BeginSubscriptionTermination(request, progress, callback, asyncState);
        }

        public UnsubscribeResponse EndSubscriptionTermination(IAsyncResult asyncResult)
        {
            return mSubscription.EndSubscriptionTermination(asyncResult);
        }
    }
}
