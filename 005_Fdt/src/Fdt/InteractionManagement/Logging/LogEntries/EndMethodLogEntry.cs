/*
 * Records the return of a logged method call and points back to the BeginMethodLogEntry it closes.
 */
namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using System.Collections.Generic;
    using System.Collections.ObjectModel;

    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A method call of a loaded object returned, with its return value and out parameters.
    /// </summary>
    public class EndMethodLogEntry : LogEntry
    {
        public EndMethodLogEntry(BeginMethodLogEntry beginEntry)
        {
            BeginEntry = beginEntry;
            // Starts empty rather than null, so readers can enumerate it before any out parameters
            // are set.
            OutParameters = new ReadOnlyCollection<IParameterInfo>(new IParameterInfo[0]);
        }

        public BeginMethodLogEntry BeginEntry { get; private set; }

        public IParameterInfo ReturnValue { get; set; }

        public ReadOnlyCollection<IParameterInfo> OutParameters { get; private set; }

        public void SetOutParameters(IEnumerable<IParameterInfo> outParameters)
        {
            // Copies the sequence into a new list, so later changes to the source don't alter the
            // entry; a null sequence throws.
            OutParameters = new List<IParameterInfo>(outParameters).AsReadOnly();
        }
    }
}
