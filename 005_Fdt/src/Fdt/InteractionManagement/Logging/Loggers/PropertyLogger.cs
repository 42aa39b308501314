namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;
    using Fdt.InteractionManagement.Configuration;
    using Fdt.InteractionManagement.Logging.LogEntries;
    using Fdt.InteractionManagement.Logging.LogQueue;
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A property logger.
    /// </summary>
    internal class PropertyLogger : LoggerBase, IPropertyLogger
    {
        /// <summary>
        /// The begin get log entry.
        /// </summary>
        private BeginGetLogEntry _beginGetLogEntry;

        /// <summary>
        /// The begin set log entry.
        /// </summary>
        private BeginSetLogEntry _beginSetLogEntry;

        /// <summary>
        /// Initializes a new instance of the <see cref="PropertyLogger"/> class.
        /// </summary>
        /// <param name="loggingQueue">The logging queue.</param>
        /// <param name="logLevel">The log level.</param>
        /// <param name="interactorId">The interactor id.</param>
        /// <param name="interfaceName">The interface name.</param>
        internal PropertyLogger(ILoggingQueue loggingQueue, LogLevel logLevel, uint interactorId, string interfaceName)
            : base(loggingQueue, logLevel, interactorId, interfaceName)
        {
        }

        /// <summary>
        /// Begins a get property method.
        /// </summary>
        /// <param name="propertyName">The property name.</param>
        public void BeginGet(string propertyName)
        {
            // Get and set begin entries are held separately, so a get and a set may be open on one
            // logger at the same time.
            _beginGetLogEntry = new BeginGetLogEntry();
            PrepareLogEntry(_beginGetLogEntry);
            _beginGetLogEntry.PropertyName = FormatMemberName(propertyName);

            AddToLog(_beginGetLogEntry);
        }

        /// <summary>
        /// Ends a get property method.
        /// </summary>
        /// <param name="returnValue">The value, that was received after executing the get method.</param>
        public void EndGet(object returnValue)
        {
            if (_beginGetLogEntry != null)
            {
                EndGetLogEntry logEntry = new EndGetLogEntry(_beginGetLogEntry);
                PrepareLogEntry(logEntry);
                // The returned value is captured only at the Full level.
                if (LogLevel == LogLevel.Full)
                {
                    logEntry.Parameter = ParameterInfoFactory.Create(returnValue);
                }

                AddToLog(logEntry);
            }
        }

        /// <summary>
        /// Begins a set property method.
        /// </summary>
        /// <param name="propertyName">The property name.</param>
        /// <param name="propertyValue">The property value.</param>
        public void BeginSet(string propertyName, object propertyValue)
        {
            _beginSetLogEntry = new BeginSetLogEntry();
            PrepareLogEntry(_beginSetLogEntry);
            // Unlike BeginGet, the name is stored without FormatMemberName.
            _beginSetLogEntry.PropertyName = propertyName;
            if (LogLevel == LogLevel.Full)
            {
                _beginSetLogEntry.Parameter = ParameterInfoFactory.Create(propertyValue);
            }

            AddToLog(_beginSetLogEntry);
        }

        /// <summary>
        /// Ends a set property method.
        /// </summary>
        public void EndSet()
        {
            if (_beginSetLogEntry != null)
            {
                var logEntry = new EndSetLogEntry(_beginSetLogEntry);
                PrepareLogEntry(logEntry);

                AddToLog(logEntry);
            }
        }

        /// <summary>
        /// Reports an exception in a set/get property method.
        /// </summary>
        /// <param name="exception">The exception.</param>
        public void ReportException(Exception exception)
        {
            // Both branches may run: once a get and a set have each begun on this logger, one
            // exception produces two entries, because neither stored begin entry is ever cleared.
            if (_beginGetLogEntry != null)
            {
                var logEntry = new ExceptionLogEntry(_beginGetLogEntry);
                PrepareLogEntry(logEntry);
                logEntry.Exception = exception;

                AddToLog(logEntry);
            }
            if (_beginSetLogEntry != null)
            {
                var logEntry = new ExceptionLogEntry(_beginSetLogEntry);
                PrepareLogEntry(logEntry);
                logEntry.Exception = exception;

                AddToLog(logEntry);
            }
        }
    }
}
