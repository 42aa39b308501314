/*
 * Data contract carrying a response message as a string, together with the name of its message
 * type.
 */
using System.Runtime.Serialization;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    [DataContract]
    internal class DtmResponseMessageWrapper : global::Fdt.Dtm.DtmResponseMessage
    {
        [DataMember]
        public string DtmResponseMessage { get; set; }

        [DataMember]
        public string MessageTypeName { get; set; }
    }
}
