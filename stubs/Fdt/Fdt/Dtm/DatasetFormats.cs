// Stand-in for the FDT 2 common components: the data set format a DTM uses and those it supports.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DatasetFormats : FdtDatatype<DatasetFormats>
    {
        [DataMember]
        public DatasetFormat Used { get; set; }

        [DataMember]
        public FdtList<DatasetFormat> Supported { get; set; }
    }
}
