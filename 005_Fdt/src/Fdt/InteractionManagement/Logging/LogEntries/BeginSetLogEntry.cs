namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A property of a loaded object is written; at the Full level with the value.
    /// </summary>
    public class BeginSetLogEntry : LogEntry
    {
        public string PropertyName { get; set; }

        public IParameterInfo Parameter { get; set; }
    }
}
