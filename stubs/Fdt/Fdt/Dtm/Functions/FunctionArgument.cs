// Stand-in for the FDT 2 common components: an argument of a DTM function.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FunctionArgument : FdtDatatype<FunctionArgument>
    {
        [DataMember]
        public int Id { get; set; }

        [DataMember]
        public string Value { get; set; }

        public FunctionArgument()
        {
        }

        public FunctionArgument(int id, string value)
        {
            Id = id;
            Value = value;
        }
    }
}
