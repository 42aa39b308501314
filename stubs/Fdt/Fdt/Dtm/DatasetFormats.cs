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

        /// <summary>FDT 3: the formats the DTM can read (take over from other DTM types).</summary>
        [DataMember]
        public FdtList<DatasetFormat> ReadSupported { get; set; }
    }
}
