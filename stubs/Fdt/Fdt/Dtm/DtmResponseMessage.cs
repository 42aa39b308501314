// Stand-in for the FDT 2 common components: base of the response messages a DTM exchanges through IDtmMessaging.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmResponseMessage
    {
    }
}
