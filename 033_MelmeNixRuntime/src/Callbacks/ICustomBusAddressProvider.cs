using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Provides custom bus addresses for protocols.
    /// </summary>
    public interface ICustomBusAddressProvider
    {
        /// <summary>
        /// Tells whether this provider can supply addresses for the protocol.
        /// </summary>
        bool IsProtocolSupported(Guid protocolId);
    }
}
