namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// A property of a loaded object is read.
    /// </summary>
    public class BeginGetLogEntry : LogEntry
    {
        public string PropertyName { get; set; }
    }
}
