// Stand-in for the FDT 2 common components: subscription to data a device sends on its own.
using System;

namespace Fdt.Communication
{
    public interface ISubscription
    {
        IAsyncResult BeginSubscriptionInitialization(SubscribeRequest request, ProgressCallback progress, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState);
        SubscribeResponse EndSubscriptionInitialization(IAsyncResult asyncResult);
        IAsyncResult BeginSubscriptionTermination(UnsubscribeRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState);
        UnsubscribeResponse EndSubscriptionTermination(IAsyncResult asyncResult);
    }
}
