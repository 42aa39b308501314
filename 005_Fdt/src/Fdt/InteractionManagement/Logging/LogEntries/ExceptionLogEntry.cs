namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using System;

    /// <summary>
    /// A call, property access or event handler of a loaded object threw an exception.
    /// </summary>
    public class ExceptionLogEntry : LogEntry
    {
        public ExceptionLogEntry(LogEntry beginEntry)
        {
            BeginEntry = beginEntry;
        }

        public LogEntry BeginEntry { get; private set; }

        public Exception Exception { get; set; }
    }
}
