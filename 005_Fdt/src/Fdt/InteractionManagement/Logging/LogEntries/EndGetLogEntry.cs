namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A property of a loaded object was read; at the Full level with its value.
    /// </summary>
    public class EndGetLogEntry : LogEntry
    {
        public EndGetLogEntry(BeginGetLogEntry beginEntry)
        {
            BeginEntry = beginEntry;
        }

        public BeginGetLogEntry BeginEntry { get; private set; }

        public IParameterInfo Parameter { get; set; }
    }
}
