using System;
using System.Collections.Generic;
using Fdt.InteractionManagement.Logging.LogEntries;

namespace Fdt.InteractionManagement.Logging.Sinks
{
    /// <summary>
    /// A log sink, named with its assembly in the interaction manager configuration, that receives
    /// the log entries.
    /// </summary>
    public interface ILogSink : IDisposable
    {
        /// <summary>
        /// Initializes the sink with the configuration string of its <see cref="Configuration.LogSinkInfo"/>.
        /// </summary>
        /// <exception cref="Exceptions.LogSinkInitializeException">The sink cannot be used.</exception>
        void Initialize(string configuration);

        /// <summary>
        /// Writes the entries.
        /// </summary>
        /// <exception cref="Exceptions.LogEntryNotSupportedException">An entry is of a kind the sink does not write.</exception>
        /// <exception cref="Exceptions.LogEntrySaveException">The sink failed; it is removed.</exception>
        void Log(IEnumerable<LogEntry> logEntries);
    }
}
