using Fdt.Communication;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// A communication channel of an FDT 3 DTM as the project offers it, with the DTM's own channel object.
    /// </summary>
    public interface IFdt3CommChannelProxy : ICommChannelProxy
    {
        ICommunicationChannel FDTChannel { get; }
    }
}
