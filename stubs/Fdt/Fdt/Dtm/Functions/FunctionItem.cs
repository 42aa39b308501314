// Stand-in for the FDT 2 common components: an entry of a DTM's function menu.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(ExecutableFunction))]
    [KnownType(typeof(UiFunction))]
    [KnownType(typeof(CommandFunction))]
    [KnownType(typeof(DocumentFunction))]
    [KnownType(typeof(FunctionGroup))]
    public abstract class FunctionItem : FdtDatatype<FunctionItem>
    {
        [DataMember]
        public string Label { get; set; }

        [DataMember]
        public bool Enabled { get; set; }
        [DataMember]
        public bool Hidden { get; set; }
        [DataMember]
        public string Descriptor { get; set; }
    }
}
