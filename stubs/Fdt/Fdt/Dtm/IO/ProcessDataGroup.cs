// Stand-in for the FDT 2 common components: a group of process data items.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.IO
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ProcessDataGroup : ProcessDataItem
    {
        public ProcessDataGroup()
        {
            ProcessDataItems = new FdtList<ProcessDataItem>();
        }

        [DataMember]
        public FdtList<ProcessDataItem> ProcessDataItems { get; set; }
    }
}
