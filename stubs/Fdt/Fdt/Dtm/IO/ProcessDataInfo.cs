// Stand-in for the FDT 2 common components: description of a DTM's process data.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.IO
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ProcessDataInfo : FdtDatatype<ProcessDataInfo>
    {
        public ProcessDataInfo()
        {
            ProcessDataItems = new FdtList<ProcessDataItem>();
        }

        [DataMember]
        public FdtList<ProcessDataItem> ProcessDataItems { get; set; }
    }
}
