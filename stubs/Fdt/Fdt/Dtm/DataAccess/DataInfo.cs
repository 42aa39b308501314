// Stand-in for the FDT 2 common components: description of a DTM's data items.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DataInfo : FdtDatatype<DataInfo>
    {
        public DataInfo()
        {
            DeviceDataItems = new FdtList<DataItem>();
        }

        [DataMember]
        public FdtList<DataItem> DeviceDataItems { get; set; }
    }
}
