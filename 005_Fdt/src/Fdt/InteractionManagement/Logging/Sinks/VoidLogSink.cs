namespace Fdt.InteractionManagement.Logging.Sinks
{
    using System.Collections.Generic;

    using Fdt.InteractionManagement.Logging.LogEntries;

    /// <summary>
    /// A void log sink. This log sink doesn't do anything.
    /// </summary>
    internal class VoidLogSink : ILogSink
    {
        /// <summary>
        /// Initializes the log sink.
        /// </summary>
        /// <param name="interactionManagerUserName">The user name of the interaction manager.</param>
        public void Initialize(string interactionManagerUserName)
        {
        }

        /// <summary>
        /// Writes the log entries to the log sink.
        /// </summary>
        /// <param name="logEntries">
        /// The log entries.
        /// </param>
        public void Log(IEnumerable<LogEntry> logEntries)
        {
        }

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
