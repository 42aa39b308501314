// Stand-in for the FDT 2 common components: an item (signal or group) of a DTM's process data.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.IO
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(IOSignalInfo))]
    [KnownType(typeof(ProcessDataGroup))]
    public abstract class ProcessDataItem : FdtDatatype<ProcessDataItem>
    {
        [DataMember]
        public string Label { get; set; }
    }
}
