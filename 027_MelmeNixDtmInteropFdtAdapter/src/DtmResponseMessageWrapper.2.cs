/*
 * A data-contract response message that serializes a string payload together with the name of its
 * message type.
 */
using System;
using System.Runtime.Serialization;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    [DataContract]
    internal class DtmResponseMessageWrapper : DtmResponseMessage
    {
        [DataMember]
        public String DtmResponseMessage { get; set; }

        [DataMember]
        public String MessageTypeName { get; set; }
    }
}
