// Stand-in for the FDT 2 common components: a data item that can be read and written.
using System;
using System.Runtime.Serialization;
using Fdt.Datatypes;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public abstract class AccessibleData : DataItem
    {
        protected AccessibleData(string id, string name, string description, bool readAccess, bool writeAccess, DatatypeInfo datatypeInfo)
            : base(name, description)
        {
            Id = id;
            ReadAccess = readAccess;
            WriteAccess = writeAccess;
            DatatypeInfo = datatypeInfo;
            SemanticInfos = new FdtList<SemanticInfo>();
        }

        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public bool ReadAccess { get; set; }

        [DataMember]
        public bool WriteAccess { get; set; }

        [DataMember]
        public DatatypeInfo DatatypeInfo { get; set; }

        [DataMember]
        public string Descriptor { get; set; }

        [DataMember]
        public FdtList<SemanticInfo> SemanticInfos { get; set; }
    }
}
