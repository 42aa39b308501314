namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using System.Collections.Generic;
    using System.Collections.ObjectModel;

    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A loaded object raised an event; at the Full level with its arguments.
    /// </summary>
    public class RaiseEventLogEntry : LogEntry
    {
        public RaiseEventLogEntry()
        {
            Parameters = new ReadOnlyCollection<IParameterInfo>(new IParameterInfo[0]);
        }

        public string EventName { get; set; }

        public ReadOnlyCollection<IParameterInfo> Parameters { get; private set; }

        public void SetParameters(IEnumerable<IParameterInfo> parameters)
        {
            Parameters = new List<IParameterInfo>(parameters).AsReadOnly();
        }
    }
}
