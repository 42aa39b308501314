namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using System.Collections.Generic;
    using System.Collections.ObjectModel;

    /// <summary>
    /// An event was delivered to its handlers on the invocation thread.
    /// </summary>
    public class EventForwardedLogEntry : LogEntry
    {
        public EventForwardedLogEntry(RaiseEventLogEntry beginEntry, IEnumerable<string> handlers)
        {
            BeginEntry = beginEntry;
            Handlers = new List<string>(handlers).AsReadOnly();
        }

        public RaiseEventLogEntry BeginEntry { get; private set; }

        public ReadOnlyCollection<string> Handlers { get; private set; }
    }
}
