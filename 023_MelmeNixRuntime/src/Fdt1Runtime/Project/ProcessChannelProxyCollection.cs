/*
 * Exposes a keyed collection of process channel proxies through IProcessChannelProxyList. An
 * unknown id is rejected with ArgumentOutOfRangeException and a null id with
 * ArgumentNullException, rather than returning null.
 */
using System;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    sealed class ProcessChannelProxyCollection : ChannelProxyCollection<IProcessChannelProxy>, IProcessChannelProxyList
    {
        IProcessChannelProxy IProcessChannelProxyList.this[string channelId]
        {
            get
            {
                if ( channelId == null )
                {
                    throw new ArgumentNullException( "channelId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId );
                }

                if ( !ContainsKey( channelId ) )
                {
                    throw new ArgumentOutOfRangeException( "channelId" );
                }

                // The ContainsKey check above means the base indexer is reached only for ids that
                // are present.
                return this[channelId];
            }
        }

        IProcessChannelProxy IProcessChannelProxyList.this[int index]
        {
            get
            {
                // Index access goes straight to the base indexer, so the base's own range
                // behaviour applies.
                return this[index];
            }
        }

        int IProcessChannelProxyList.Count()
        {
            return Count();
        }
    }
}
