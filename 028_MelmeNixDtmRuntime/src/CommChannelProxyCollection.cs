/*
 * Exposes ChannelProxyCollection through ICommChannelProxyList, adding argument checks to the
 * string indexer and forwarding the position indexer and Count to the base class.
 */
namespace MelmeNix.DtmRuntime {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using MelmeNix.Runtime;
    
    public sealed class CommChannelProxyCollection : MelmeNix.DtmRuntime.ChannelProxyCollection<MelmeNix.Runtime.ICommChannelProxy>, IEnumerable, MelmeNix.Runtime.ICommChannelProxyList {
        public CommChannelProxyCollection() {
        }
        
        MelmeNix.Runtime.ICommChannelProxy MelmeNix.Runtime.ICommChannelProxyList.this[string channelId] {
            get {
                // An empty id is rejected with ArgumentNullException, the same as null.
                if (string.IsNullOrEmpty(channelId)) {
                    throw new ArgumentNullException("channelId", DtmRuntimeCommonResources.ArgumentNullExceptionInvalidChannelId);
                }
                if (this.ContainsKey(channelId)) {
                    return this[channelId];
                }
                // A missing id raises ArgumentOutOfRangeException with the id in its message,
                // instead of letting the dictionary throw KeyNotFoundException.
                string message = string.Format(DtmRuntimeCommonResources.CommChannelProxyCollectionContainsNoKeyForChannelId, channelId);
                throw new ArgumentOutOfRangeException("channelId", message);
            }
        }
        
        MelmeNix.Runtime.ICommChannelProxy MelmeNix.Runtime.ICommChannelProxyList.this[int index] {
            get {
                return this[index];
            }
        }
        
        int MelmeNix.Runtime.ICommChannelProxyList.Count() {
            return this.Count();
        }
    }
}
