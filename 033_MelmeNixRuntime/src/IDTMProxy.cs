using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime.Callbacks;


namespace MelmeNix.Runtime
{
    /// <summary>
    /// The DTM Proxy allows to access the DTM functionality. It derives essential functions
    /// from <see cref="IDTMProxyBase"/>.
    /// </summary>
    public interface IDTMProxy : IDisposable, IDTMProxyBase, IProxyBaseFunctions, IProxyBaseOnline
    {
        /// <summary>
        /// Gets the FDT interface version of this DTM instance.
        /// </summary>
        FDTVersion FdtVersion { get; }

        /// <summary>
        /// Gets whether this DTM has communication channels.<p/>
        /// In such case <see cref="CommChannels"/> can be called to get
        /// them.
        /// </summary>
        bool HasCommChannels { get; }


        /// <summary>
        /// Gets information about all communication channels offered by this DTM.
        /// </summary>
        IReadOnlyCollection<CommChannelInfo> CommChannelInfos { get; }

        /// <summary>
        /// Gets all communication channels offered by this DTM.
        /// </summary>
        ICommChannelProxyList CommChannels { get; }

        /// <summary>
        /// Gets whether this DTM has child blocks.<p/>
        /// In such case <see cref="Blocks"/> can be called to get
        /// child blocks of this DTM.
        /// </summary>
        bool HasBlocks { get; }

        /// <summary>
        /// Gets the list of all contained child blocks of this DTM.
        /// </summary>
        IDTMProxyList Blocks { get; }

        /// <summary>
        /// Gets the events for this DTM proxy.
        /// </summary>
        IDtmProxyEvents Events { get; }

        /// <summary>
        /// Gets the current state of the DTM instance.
        /// </summary>
        DTMStateEnum DTMState { get; }

        /// <summary>
        /// Sets the list of IDs for the child DTMs, which corresponds to the <see cref="CommChannelInfo"/> 
        /// of this DTM, of this DTM. The order and count must match the communication channel 
        /// information reported in <see cref="CommChannelInfos"/> of this DTM.
        /// </summary>
        /// <param name="childIDs">The DTM IDs of the child DTMs. Null if no DTM is attached to the channel.</param>
        void SetChildBusAddresses(string[] childIDs);

        /// <summary>
        /// Helper to get a custom bus address.
        /// </summary>
        /// <param name="protocolId">The protocolId to search for.</param>
        /// <returns>The requested bus address. Null if not found</returns>
        ICustomBusAddress GetCustomBusAddress(Guid protocolId);

        /// <summary>
        /// Returns the CommChannel which matches to the given channelId.
        /// </summary>
        /// <param name="channelId">The channelId for this search</param>
        /// <returns>the commChannel with the given channelId, null if not found</returns>
        ICommChannelProxy GetCommChannelByChannelId(string channelId);

        /// <summary>
        /// Gets the active protocols.
        /// </summary>
        IReadOnlyCollection<BusProtocol> GetActiveProtocols();
    }
}
