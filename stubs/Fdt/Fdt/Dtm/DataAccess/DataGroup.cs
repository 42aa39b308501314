// Stand-in for the FDT 2 common components: a group of data items of a DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DataGroup : DataItem
    {
        public DataGroup(string name, string description, FdtList<DataItem> dataItems)
            : base(name, description)
        {
            DataItems = dataItems;
        }

        [DataMember]
        public FdtList<DataItem> DataItems { get; set; }
    }
}
