// Stand-in for the FDT 2 common components: progress of a long operation in percent.
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ProgressInfo : FdtDatatype<ProgressInfo>
    {
        public ProgressInfo()
        {
        }

        public ProgressInfo(int percentComplete)
        {
            PercentComplete = percentComplete;
        }

        [DataMember]
        public int PercentComplete { get; set; }

        /// <summary>FDT 3: a text describing the current step.</summary>
        [DataMember]
        public string Message { get; set; }
    }
}
