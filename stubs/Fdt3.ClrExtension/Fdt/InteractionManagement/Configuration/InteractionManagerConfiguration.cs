// Stand-in for the FDT 3 interaction manager: its configuration (the log sinks the calls are traced to).
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Configuration
{
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public sealed class InteractionManagerConfiguration
    {
        [DataMember]
        public ReadOnlyCollection<LogSinkInfo> LogSinks { get; private set; }

        public void SetLogSinks(IEnumerable<LogSinkInfo> logSinks)
        {
            LogSinks = new List<LogSinkInfo>(logSinks).AsReadOnly();
        }
    }
}
