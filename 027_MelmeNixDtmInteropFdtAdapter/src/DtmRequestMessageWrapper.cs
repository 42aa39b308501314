/*
 * Data contract carrying a request message as a DtmWebUiMessage object.
 */
using System.Runtime.Serialization;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    [DataContract]
    internal class DtmRequestMessageWrapper : global::Fdt.Dtm.DtmRequestMessage
    {
        [DataMember]
        public DtmWebUiMessage DtmRequestMessage { get; set; }
    }
}
