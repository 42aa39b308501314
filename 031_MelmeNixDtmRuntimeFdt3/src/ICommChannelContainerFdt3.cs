using Fdt.Communication;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// A communication channel container whose channel is an FDT 3 communication channel.
    /// </summary>
    public interface ICommChannelContainerFdt3 : ICommChannelContainer
    {
        ICommunicationChannel Fdt3CommunicationChannel { get; }
    }
}
