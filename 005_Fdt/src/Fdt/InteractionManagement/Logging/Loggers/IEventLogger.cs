namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;
    using System.Reflection;

    /// <summary>
    /// Logs an event of a loaded object and its delivery to the handlers.
    /// </summary>
    internal interface IEventLogger
    {
        void RaiseEvent(string eventName, params object[] parameters);

        void EventForwarded(MethodInfo[] invokedHandlers);

        void ReportException(Exception exception, MethodInfo handler);
    }
}
