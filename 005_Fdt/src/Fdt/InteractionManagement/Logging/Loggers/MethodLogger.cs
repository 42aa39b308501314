namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;

    using Fdt.InteractionManagement.Configuration;
    using Fdt.InteractionManagement.Logging.LogEntries;
    using Fdt.InteractionManagement.Logging.LogQueue;
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A method logger.
    /// </summary>
    internal class MethodLogger : LoggerBase, IMethodLogger
    {
        /// <summary>
        /// The begin log entry.
        /// </summary>
        private BeginMethodLogEntry _beginLogEntry;

        /// <summary>
        /// Initializes a new instance of the <see cref="MethodLogger"/> class.
        /// </summary>
        /// <param name="loggingQueue">The logging queue.</param>
        /// <param name="logLevel">The log level.</param>
        /// <param name="interactorId">The interactor id.</param>
        /// <param name="interfaceName">The interface name.</param>
        internal MethodLogger(ILoggingQueue loggingQueue, LogLevel logLevel, uint interactorId, string interfaceName)
            : base(loggingQueue, logLevel, interactorId, interfaceName)
        {
        }

        /// <summary>
        /// Begins a method.
        /// </summary>
        /// <param name="methodName">The name of the method.</param>
        /// <param name="parameters">The parameters.</param>
        public void BeginMethod(string methodName, params object[] parameters)
        {
            // Each call replaces the stored begin entry, so after nested or overlapping calls on
            // one logger the End and exception entries refer to the latest begin.
            _beginLogEntry = new BeginMethodLogEntry();
            this.PrepareLogEntry(_beginLogEntry);
            _beginLogEntry.MethodName = FormatMemberName(methodName);
            // Arguments are captured only at the Full level; at other levels only the method name
            // is logged.
            if (LogLevel == LogLevel.Full)
            {
                _beginLogEntry.SetParameters(GetParameterInfos(parameters));
            }

            AddToLog(_beginLogEntry);
        }

        /// <summary>
        /// Ends a method.
        /// </summary>
        public void EndMethod()
        {
            // An End without a preceding BeginMethod is silently ignored.
            if (_beginLogEntry != null)
            {
                EndMethodLogEntry logEntry = new EndMethodLogEntry(_beginLogEntry);
                PrepareLogEntry(logEntry);
                AddToLog(logEntry);
            }
        }

        /// <summary>
        /// Ends a method.
        /// </summary>
        /// <param name="returnValue">The value, that was returned by the method.</param>
        public void EndMethod(object returnValue)
        {
            if (_beginLogEntry != null)
            {
                EndMethodLogEntry logEntry = new EndMethodLogEntry(_beginLogEntry);
                PrepareLogEntry(logEntry);
                // Unlike the parameters in BeginMethod, the return value is captured at every log
                // level, not only at Full.
                logEntry.ReturnValue = ParameterInfoFactory.Create(returnValue);

                AddToLog(logEntry);
            }
        }

        /// <summary>
        /// Ends a method.
        /// </summary>
        /// <param name="returnValue">The value, that was returned by the method.</param>
        /// <param name="outParams">Out parameters.</param>
        public void EndMethod(object returnValue, params object[] outParams)
        {
            if (_beginLogEntry != null)
            {
                EndMethodLogEntry logEntry = new EndMethodLogEntry(_beginLogEntry);
                PrepareLogEntry(logEntry);
                logEntry.ReturnValue = ParameterInfoFactory.Create(returnValue);
                // Out parameters are captured at every log level, regardless of LogLevel.
                logEntry.SetOutParameters(GetParameterInfos(outParams));

                AddToLog(logEntry);
            }
        }

        /// <summary>
        /// Reports an exception in a method.
        /// </summary>
        /// <param name="exception">The exception.</param>
        public void ReportException(Exception exception)
        {
            // An exception reported before any BeginMethod is dropped.
            if (_beginLogEntry != null)
            {
                var logEntry = new ExceptionLogEntry(_beginLogEntry);
                PrepareLogEntry(logEntry);
                logEntry.Exception = exception;

                AddToLog(logEntry);
            }
        }
    }
}
