using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    public interface IEnvironmentCommChannels
    {
        /// <summary>
        /// The channel is identified only by its string id.
        /// </summary>
        void ReleaseChannelReference(string channelId);
    }
}
