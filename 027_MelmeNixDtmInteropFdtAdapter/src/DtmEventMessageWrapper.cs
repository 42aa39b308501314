/*
 * Data contract carrying an event message as a string, together with the name of its message type.
 */
using System.Runtime.Serialization;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    [DataContract]
    internal class DtmEventMessageWrapper : global::Fdt.Dtm.DtmEventMessage
    {
        [DataMember]
        public string DtmEventMessage { get; set; }

        [DataMember]
        public string MessageTypeName { get; set; }
    }
}
