using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// A communication channel container whose channel is an FDT 1.2 communication channel.
    /// </summary>
    public interface ICommChannelContainerFdt1 : ICommChannelContainer
    {
        IFdtCommunication Fdt1CommunicationChannel { get; }
    }
}
