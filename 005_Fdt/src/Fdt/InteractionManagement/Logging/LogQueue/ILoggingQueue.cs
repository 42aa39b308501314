using System;
using Fdt.InteractionManagement.Logging.LogEntries;

namespace Fdt.InteractionManagement.Logging.LogQueue
{
    /// <summary>
    /// Queues log entries and hands them to the log sinks on a thread of its own.
    /// </summary>
    internal interface ILoggingQueue : IDisposable
    {
        void AddEntryToQueue(LogEntry logEntry);
    }
}
