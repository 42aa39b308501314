// Stand-in for the FDT 2 common components (Fdt.Transformers): the values of a parameter document that are no FDT
// data type of their own (the stand-in parameter transformer writes them beside the data types).
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Fdt.Dtm.DataAccess;

namespace Fdt.Transformers
{
    [DataContract(Namespace = TransformerXml.Namespace)]
    internal class ParameterState
    {
        [DataMember]
        public string GuiLabel { get; set; }
        [DataMember]
        public ModificationInDtm ModificationInDtm { get; set; }
        [DataMember]
        public ModificationInDevice? ModificationInDevice { get; set; }
        [DataMember]
        public List<Guid> ActiveProtocols { get; set; }
    }
}
