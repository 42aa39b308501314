/*
 * Exposes a channel proxy collection through the process-channel list interface, checking string
 * lookups before delegating them, and forwarding hash lookups and Count to the base collection.
 */
#region

using System;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;

#endregion

namespace MelmeNix.DtmRuntime.Fdt1 {
  internal sealed class ProcessChannelProxyCollection
    : ChannelProxyCollection <IProcessChannelProxy>, IProcessChannelProxyList {
    #region Implementation of IProcessChannelProxyList

    IProcessChannelProxy IProcessChannelProxyList.this[string channelId] {
      get {
        if (channelId == null)
          throw new ArgumentNullException(nameof(channelId),
                                          RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId);
        // Null and unknown ids are rejected here, before the base indexer is reached.
        if (!ContainsKey(channelId)) throw new ArgumentOutOfRangeException(nameof(channelId));

        return this[channelId];
      }
    }

    /// <summary>
    /// The hash goes straight to the base indexer, with no check at this level.
    /// </summary>
    IProcessChannelProxy IProcessChannelProxyList.this[int hash] {
      get { return this[hash]; }
    }

    int IProcessChannelProxyList.Count() {
      return Count();
    }

    #endregion
  }
}
