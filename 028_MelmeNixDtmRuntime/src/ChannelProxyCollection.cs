/*
 * Holds disposable channel proxies keyed by channel id, with lookup by id or by position in the
 * dictionary's value order.
 */
namespace MelmeNix.DtmRuntime {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    
    public abstract class ChannelProxyCollection<T> : IEnumerable where T : IDisposable {
        private readonly Dictionary<string, T> mDictionary;
        
        public ChannelProxyCollection() {
            this.mDictionary = new Dictionary<string, T>();
        }
        
        public T this[string channelId] {
            get {
                return this.mDictionary[channelId];
            }
        }
        
        public T this[int index] {
            get {
                // ElementAt walks the values in dictionary enumeration order, so a lookup by
                // position costs time that grows with the index.
                return this.mDictionary.Values.ElementAt(index);
            }
        }
        
        public virtual IEnumerator GetEnumerator() {
            return this.mDictionary.Values.GetEnumerator();
        }
        
        public bool ContainsKey(string channelId) {
            return this.mDictionary.ContainsKey(channelId);
        }
        
        public void Remove(string channelId) {
            // Throws KeyNotFoundException for an unknown id; the proxy leaves the dictionary
            // before it is disposed.
            IDisposable proxy = this.mDictionary[channelId];
            this.mDictionary.Remove(channelId);
            proxy.Dispose();
        }
        
        public void Clear() {
            // Clear only drops the entries; unlike Remove, it disposes no proxy.
            this.mDictionary.Clear();
        }
        
        public int Count() {
            return this.mDictionary.Count;
        }
        
        public void Add(string channelId, T channelProxy) {
            // Adding an id that is already present throws ArgumentException.
            this.mDictionary.Add(channelId, channelProxy);
        }
    }
}
