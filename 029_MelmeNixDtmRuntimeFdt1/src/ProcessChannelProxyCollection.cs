/*
 * Exposes the base channel proxy collection through IProcessChannelProxyList, with explicit
 * members for lookup by channel id or by position and a count.
 */
using System;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Implementation of a process channel proxy collection.
    /// </summary>
    internal sealed class ProcessChannelProxyCollection : ChannelProxyCollection<IProcessChannelProxy>, IProcessChannelProxyList
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public ProcessChannelProxyCollection()
            : base()
        {
        }

        #region IProcessChannelProxyList implementation

        IProcessChannelProxy IProcessChannelProxyList.this[string channelId]
        {
            get
            {
                // A null id is rejected up front with an ArgumentNullException.
                if (channelId == null)
                {
                    throw new ArgumentNullException(LogTags.INVALID_CHANNEL_ID, RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId);
                }

                // An unknown id always ends in an ArgumentOutOfRangeException with the no-item tag
                // as its parameter name.
                if (!this.ContainsKey(channelId))
                {
                    throw new ArgumentOutOfRangeException(LogTags.NO_ITEM_FOUND);
                }
                return this[channelId];
            }
        }

        IProcessChannelProxy IProcessChannelProxyList.this[int index]
        {
            // The position goes to the base indexer without any range check here.
            get { return this[index]; }
        }

        int IProcessChannelProxyList.Count()
        {
            return Count();
        }

        #endregion IProcessChannelProxyList implementation
    }
}
