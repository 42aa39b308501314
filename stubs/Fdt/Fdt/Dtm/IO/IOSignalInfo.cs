// Stand-in for the FDT 2 common components: one input/output signal of a DTM's process data.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.IO
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class IOSignalInfo : ProcessDataItem
    {
        [DataMember]
        public string Id { get; set; }
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public string FrameApplicationTag { get; set; }
        [DataMember]
        public bool IsLocked { get; set; }
    }
}
