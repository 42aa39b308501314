/*
 * Extends the environment's channel access with a lookup of an FDT communication reference by
 * channel id.
 */
using Ralronex.Fdt100;

namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentCommChannelsFdt1 : IEnvironmentCommChannels
    {
        IFdtCommunication GetChannelReference(string channelId);
    }
}
