/*
 * A data-contract request message that adds one serialized member holding a web UI message.
 */
using System.Runtime.Serialization;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    [DataContract]
    internal class DtmRequestMessageWrapper : DtmRequestMessage
    {
        [DataMember]
        public DtmWebUiMessage DtmRequestMessage { get; set; }
    }
}
