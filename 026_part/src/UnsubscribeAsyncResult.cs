using System;
using Fdt.Communication;
using MelmeNix.Runtime.Utilities;

/// <summary>
/// Pending termination of a subscription: its unsubscribe request goes to FDT 1.2 as an operation of the channel
/// host, and its response ends the subscription.
/// </summary>
internal sealed class UnsubscribeAsyncResult : AsyncResult
{
    private readonly SubscribeAsyncResult subscription;
    private readonly UnsubscribeRequest request;
    private readonly IChannelHost host;
    private UnsubscribeOperation operation;
    private UnsubscribeResponse response;

    public UnsubscribeAsyncResult(SubscribeAsyncResult subscription, UnsubscribeRequest request, AsyncCallback callback, object asyncState, IChannelHost host)
        : base(callback, asyncState)
    {
        this.subscription = subscription;
        this.request = request;
        this.host = host;
    }

    public UnsubscribeResponse GetResponse()
    {
        return response;
    }

    public Guid GetProtocolId()
    {
        return subscription.GetProtocolId();
    }

    /// <summary>The communication reference of the subscription's connection.</summary>
    public Guid GetOwnerReference()
    {
        return subscription.GetCommunicationReference();
    }

    public string GetChannelName()
    {
        return subscription.GetServiceName();
    }

    public void BeginUnsubscribe()
    {
        operation = new UnsubscribeOperation(this, subscription.GetCommChannel(), host.GetLogger(), request);
        host.Register(operation);
    }

    public void CompleteUnsubscribe(UnsubscribeResponse unsubscribeResponse)
    {
        host.Unregister(operation);
        host.GetContextBinder().Detach(subscription);
        response = unsubscribeResponse;
        SetComplete();
    }
}
