namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// A property of a loaded object was written.
    /// </summary>
    public class EndSetLogEntry : LogEntry
    {
        public EndSetLogEntry(BeginSetLogEntry beginEntry)
        {
            BeginEntry = beginEntry;
        }

        public BeginSetLogEntry BeginEntry { get; private set; }
    }
}
