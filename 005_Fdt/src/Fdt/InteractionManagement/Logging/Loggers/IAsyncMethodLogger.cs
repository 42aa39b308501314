namespace Fdt.InteractionManagement.Logging.Loggers
{
    /// <summary>
    /// Logs the Begin, Cancel and End calls of an asynchronous call and the callbacks delivered for
    /// it.
    /// </summary>
    internal interface IAsyncMethodLogger : IMethodLogger
    {
        void Callback(string callbackName, object parameter);
    }
}
