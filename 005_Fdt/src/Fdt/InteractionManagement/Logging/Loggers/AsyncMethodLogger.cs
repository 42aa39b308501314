/*
 * Adds callback logging to the method logger for asynchronous calls. Each delivered callback
 * becomes a CallbackLogEntry that is queued the same way as the method entries.
 */
namespace Fdt.InteractionManagement.Logging.Loggers
{
    using Fdt.InteractionManagement.Configuration;
    using Fdt.InteractionManagement.Logging.LogEntries;
    using Fdt.InteractionManagement.Logging.LogQueue;
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    internal class AsyncMethodLogger : MethodLogger, IAsyncMethodLogger
    {
        internal AsyncMethodLogger(ILoggingQueue loggingQueue, LogLevel logLevel, uint interactorId, string interfaceName)
            : base(loggingQueue, logLevel, interactorId, interfaceName)
        {
        }

        public void Callback(string callbackName, object parameter)
        {
            var logEntry = new CallbackLogEntry();
            PrepareLogEntry(logEntry);
            logEntry.CallbackName = FormatMemberName(callbackName);
            // The parameter is captured only at the Full level; at any other level the entry's
            // Parameter stays null.
            if (LogLevel == LogLevel.Full)
            {
                logEntry.Parameter = ParameterInfoFactory.Create(parameter);
            }

            AddToLog(logEntry);
        }
    }
}
