using Fdt.Communication;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// A communication channel container whose channel is an FDT 2 communication channel.
    /// </summary>
    public interface ICommChannelContainerFdt2 : ICommChannelContainer
    {
        ICommunicationChannel Fdt2CommunicationChannel { get; }
    }
}
