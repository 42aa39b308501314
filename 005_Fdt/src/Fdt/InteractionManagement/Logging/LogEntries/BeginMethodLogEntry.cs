namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using System.Collections.Generic;
    using System.Collections.ObjectModel;

    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A method of a loaded object was called; at the Full level with its arguments.
    /// </summary>
    public class BeginMethodLogEntry : LogEntry
    {
        public BeginMethodLogEntry()
        {
            Parameters = new ReadOnlyCollection<IParameterInfo>(new IParameterInfo[0]);
        }

        public string MethodName { get; set; }

        public ReadOnlyCollection<IParameterInfo> Parameters { get; private set; }

        public void SetParameters(IEnumerable<IParameterInfo> parameters)
        {
            Parameters = new List<IParameterInfo>(parameters).AsReadOnly();
        }
    }
}
