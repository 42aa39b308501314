// Stand-in for the FDT 2 common components: progress of a long operation with the results found so far.
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ProgressInfo<T> : ProgressInfo
    {
        public ProgressInfo()
        {
        }

        public ProgressInfo(int percentComplete, T data) : base(percentComplete)
        {
            Data = data;
        }

        [DataMember]
        public T Data { get; set; }

        /// <summary>FDT 3 name of <see cref="Data"/>: the results found so far.</summary>
        public T IntermediateResult
        {
            get { return Data; }
            set { Data = value; }
        }
    }
}
