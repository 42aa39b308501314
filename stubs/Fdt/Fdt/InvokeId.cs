// Stand-in for the FDT 2 common components: identifies an opened DTM user interface.
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class InvokeId : FdtDatatype<InvokeId>
    {
        [DataMember]
        public Guid Id { get; set; }

        public InvokeId()
        {
        }

        public InvokeId(Guid id)
        {
            Id = id;
        }
    }
}
