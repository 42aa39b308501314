/*
 * Logs an event in up to three entries. RaiseEvent queues a RaiseEventLogEntry and keeps it, and
 * EventForwarded and ReportException queue entries that point back to the kept one. Before any
 * RaiseEvent, both later calls log nothing.
 */
namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;
    using System.Linq;
    using System.Reflection;
    using System.Globalization;

    using Fdt.InteractionManagement.Configuration;
    using Fdt.InteractionManagement.Logging.LogEntries;
    using Fdt.InteractionManagement.Logging.LogQueue;

    internal class EventLogger : LoggerBase, IEventLogger
    {
        /// <summary>
        /// Only the latest raised event is kept. A new RaiseEvent replaces it, so later forwarded
        /// and exception entries refer to that one.
        /// </summary>
        private RaiseEventLogEntry _raiseEventLogEntry;

        internal EventLogger(ILoggingQueue loggingQueue, LogLevel logLevel, uint interactorId, string interfaceName)
            : base(loggingQueue, logLevel, interactorId, interfaceName)
        {
        }

        public void RaiseEvent(string eventName, params object[] parameters)
        {
            _raiseEventLogEntry = new RaiseEventLogEntry();
            PrepareLogEntry(_raiseEventLogEntry);
            _raiseEventLogEntry.EventName = FormatMemberName(eventName);
            if (LogLevel == LogLevel.Full)
            {
                _raiseEventLogEntry.SetParameters(GetParameterInfos(parameters));
            }

            AddToLog(_raiseEventLogEntry);
        }

        public void EventForwarded(MethodInfo[] invokedHandlers)
        {
            if (_raiseEventLogEntry != null)
            {
                // The handler names are read out at once, when the entry copies them into its own
                // list.
                var logEntry = new EventForwardedLogEntry(_raiseEventLogEntry, invokedHandlers.Select(GetHandlerName));
                PrepareLogEntry(logEntry);
                AddToLog(logEntry);
            }
        }

        public void ReportException(Exception exception, MethodInfo handler)
        {
            if (_raiseEventLogEntry != null)
            {
                var logEntry = new ExceptionLogEntry(_raiseEventLogEntry);
                PrepareLogEntry(logEntry);
                // The handler's own exception, not the TargetInvocationException around it.
                logEntry.Exception = exception.InnerException ?? exception;

                AddToLog(logEntry);
            }
        }

        /// <summary>
        /// A handler named OnChanged on type My.Listener gives "My.Listener.OnChanged"; a method
        /// with no declaring type gives just its name.
        /// </summary>
        private static string GetHandlerName(MethodInfo handler)
        {
            return handler.DeclaringType == null
                ? handler.Name
                : string.Format(CultureInfo.InvariantCulture, "{0}.{1}", handler.DeclaringType.FullName, handler.Name);
        }
    }
}
