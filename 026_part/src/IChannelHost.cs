/// <summary>
/// Supplies a title, logger and context binder, and tracks async operations via register,
/// unregister and swapping one for a replacement.
/// </summary>
internal interface IChannelHost
{
    string GetTitle();

    MelmeNix.DtmInterop.IInteropLogger GetLogger();

    IContextBinder GetContextBinder();

    void Register(AsyncOperationBase operation);

    void Exchange(AsyncOperationBase current, AsyncOperationBase replacement);

    void Unregister(AsyncOperationBase operation);
}
