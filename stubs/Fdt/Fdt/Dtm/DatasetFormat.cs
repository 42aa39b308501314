// Stand-in for the FDT 2 common components: identifies a DTM data set format.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DatasetFormat : FdtDatatype<DatasetFormat>
    {
        public DatasetFormat()
        {
        }

        public DatasetFormat(Guid id)
        {
            Id = id;
        }

        [DataMember]
        public Guid Id { get; set; }
    }
}
