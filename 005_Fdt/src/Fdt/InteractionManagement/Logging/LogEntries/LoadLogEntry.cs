namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// The loading of an object of a DTM: its assembly and class.
    /// </summary>
    public abstract class LoadLogEntry : LogEntry
    {
        public string AssemblyName { get; set; }

        public string ClassName { get; set; }
    }
}
