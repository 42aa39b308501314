using MelmeNix.Runtime.Resources;
using System;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Implementation of <see cref="Fdt.Communication.CommunicationChannelCollection"/>.
    /// </summary>
    internal sealed class CommChannelProxyCollection : ChannelProxyCollection<ICommChannelProxy>, ICommChannelProxyList
    {
        #region Properties
        /// <summary>
        /// Gets the communication channel proxy with the specified channel identifier
        /// </summary>
        ICommChannelProxy ICommChannelProxyList.this[string channelId]
        {
            get
            {
                // Both null and empty ids throw ArgumentNullException, not ArgumentException.
                if (string.IsNullOrEmpty(channelId))
                {
                    throw new ArgumentNullException("channelId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId);
                }

                // An unknown id is reported as out of range instead of failing inside the base
                // indexer's lookup.
                if (ContainsKey(channelId))
                {
                    return this[channelId];
                }

                string infoText = string.Format(RuntimeFrameResources.CommChannelProxyCollectionContainsNoKeyForChannelId, channelId);
                throw new ArgumentOutOfRangeException("channelId", infoText);
            }
        }

        /// <summary>
        /// Gets the communication channel proxy at the specified index within the collection
        /// </summary>
        ICommChannelProxy ICommChannelProxyList.this[int index]
        {
            get
            {
                return base[index];
            }
        }

        #endregion Properties

        #region Methods
        /// <summary>
        /// Returns the number of elementts in the collection
        /// </summary>
        /// <returns>number of elements</returns>
        int ICommChannelProxyList.Count()
        {
            return base.Count();
        }
        #endregion Methods
    }
}
