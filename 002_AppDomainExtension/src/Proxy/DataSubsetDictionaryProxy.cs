/*
 * Presents a string-keyed dictionary of data subsets that lives in another application domain,
 * forwarding lookups, additions, removals and enumeration to its marshaller. Every
 * IDataSubsetRemoteable that comes back is wrapped in a fresh DataSubsetProxy. As a result, two
 * lookups of the same key give two different proxy objects for the same remote subset. Enumeration
 * fetches all items at once and then works on that copy.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Carriers.AbortCallback;
using AppDomainExtension.Carriers.AsyncCallback;
using AppDomainExtension.Carriers.AsyncResult;
using AppDomainExtension.Carriers.CancelEvent;
using AppDomainExtension.Carriers.CloseMeRequest;
using AppDomainExtension.Carriers.FdtProgress;
using AppDomainExtension.Carriers.Parameter;
using AppDomainExtension.Carriers.SubscriptionCallback;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Comparison;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;
using AppDomainExtension.Proxy;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for an object's IDataSubsetDictionary in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DataSubsetDictionaryProxy : ProxyBase, IDataSubsetDictionary
    {
        internal DataSubsetDictionaryProxy(IDataSubsetDictionaryRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDataSubsetDictionaryRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Remoting and unloaded-domain exceptions are swallowed, so a dictionary whose
                // domain is gone can still be disconnected.
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public IDataSubset this[string key]
        {
            get
            {
                // The indexer has only a getter; entries are created through Add. A null value
                // from the marshaller gives null rather than a proxy around null.
                var value = WrappedMarshaller.GetItem(key);
                return value == null ? null : new DataSubsetProxy(value);
            }
        }

        public IDataSubset Add(string key, byte[] data)
        {
            // Each call wraps the returned subset in a new proxy, even for a key that was added
            // before.
            var result = WrappedMarshaller.Add(key, data);
            return result == null ? null : new DataSubsetProxy(result);
        }

        public IDataSubset Add(string key, byte[] data, string descriptor)
        {
            var result = WrappedMarshaller.Add(key, data, descriptor);
            return result == null ? null : new DataSubsetProxy(result);
        }

        public bool Remove(string key)
        {
            return WrappedMarshaller.Remove(key);
        }

        public void Clear()
        {
            WrappedMarshaller.Clear();
        }

        public bool ContainsKey(string key)
        {
            return WrappedMarshaller.ContainsKey(key);
        }

        public bool TryGetValue(string key, out IDataSubset value)
        {
            IDataSubsetRemoteable valueValue;
            var result = WrappedMarshaller.TryGetValue(key, out valueValue);
            // value is assigned whatever result is, and it is null whenever the marshaller hands
            // back no subset.
            value = valueValue == null ? null : new DataSubsetProxy(valueValue);
            return result;
        }

        public IEnumerator<KeyValuePair<string, IDataSubset>> GetEnumerator()
        {
            // Enumerates a list built by GetItems at this moment. Later changes in the other
            // domain are not seen by an enumeration that has already started.
            return GetItems().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            // The non-generic enumerator reuses the generic one, so both see the same snapshot.
            return GetEnumerator();
        }

        internal List<KeyValuePair<string, IDataSubset>> GetItems()
        {
            var items = WrappedMarshaller.GetItems();
            // Each pair keeps its key as it is; a null value stays null instead of being wrapped.
            return items.Select(it => new KeyValuePair<string, IDataSubset>(it.Key, it.Value == null ? null : new DataSubsetProxy(it.Value))).ToList();
        }
    }
}
