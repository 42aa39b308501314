using System;
using MelmeNix.Runtime;
namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// A communication channel of an FDT 2 DTM as the project offers it, with the DTM's own channel object.
    /// </summary>
    public interface IFDT2CommChannelProxy : ICommChannelProxy
    {
        Fdt.Communication.ICommunicationChannel FDTChannel { get; }
    }
}
