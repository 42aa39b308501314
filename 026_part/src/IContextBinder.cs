/// <summary>
/// Keeps the running subscriptions of a channel (those whose data FDT 1.2 still sends).
/// </summary>
internal interface IContextBinder
{
    void Attach(SubscribeAsyncResult subscription);

    void Detach(SubscribeAsyncResult subscription);
}
