/*
 * Implements IDataSubsetDictionary over a DataSubsetDictionaryProxy, keyed by string. Lookups,
 * adds and enumeration each take the IDataSubset the proxy returns, cast it to DataSubsetProxy and
 * wrap it in a new DataSubsetLifetimeWrapper, so callers receive wrappers and null stays null.
 * Remove, Clear and ContainsKey forward unchanged. Nothing is cached: every access creates new
 * wrappers, and enumeration works on a list built when GetEnumerator is called.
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

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out an object's IDataSubsetDictionary in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DataSubsetDictionaryLifetimeWrapper : LifetimeWrapperBase<DataSubsetDictionaryProxy>, IDataSubsetDictionary
    {
        internal DataSubsetDictionaryLifetimeWrapper(DataSubsetDictionaryProxy proxy)
            : base(proxy)
        {
        }

        public IDataSubset this[string key]
        {
            get
            {
                var value = Proxy[key];
                // A non-null value that is not a DataSubsetProxy makes the cast throw
                // InvalidCastException. The same holds wherever a DataSubsetProxy cast appears
                // below.
                return value == null ? null : new DataSubsetLifetimeWrapper((DataSubsetProxy)value);
            }
        }

        /// <summary>
        /// Key and data go to the proxy as given; this wrapper does not check for an existing key.
        /// </summary>
        public IDataSubset Add(string key, byte[] data)
        {
            var result = Proxy.Add(key, data);
            return result == null ? null : new DataSubsetLifetimeWrapper((DataSubsetProxy)result);
        }

        /// <summary>
        /// Same as the two-argument Add, with the descriptor passed through as well.
        /// </summary>
        public IDataSubset Add(string key, byte[] data, string descriptor)
        {
            var result = Proxy.Add(key, data, descriptor);
            return result == null ? null : new DataSubsetLifetimeWrapper((DataSubsetProxy)result);
        }

        public bool Remove(string key)
        {
            return Proxy.Remove(key);
        }

        public void Clear()
        {
            Proxy.Clear();
        }

        public bool ContainsKey(string key)
        {
            return Proxy.ContainsKey(key);
        }

        public bool TryGetValue(string key, out IDataSubset value)
        {
            IDataSubset valueValue;
            var result = Proxy.TryGetValue(key, out valueValue);
            // The out value is wrapped whenever the proxy set it to non-null, even if result is
            // false; a null value yields null.
            value = valueValue == null ? null : new DataSubsetLifetimeWrapper((DataSubsetProxy)valueValue);
            return result;
        }

        public IEnumerator<KeyValuePair<string, IDataSubset>> GetEnumerator()
        {
            var items = Proxy.GetItems();
            // ToList materialises the items, so the enumerator walks a snapshot of what GetItems
            // returned at this call, and later dictionary changes are not seen. For example, three
            // items give three pairs with their keys unchanged and each value newly wrapped.
            return items.Select(it => new KeyValuePair<string, IDataSubset>(it.Key, it.Value == null ? null : new DataSubsetLifetimeWrapper((DataSubsetProxy)it.Value))).ToList().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            // Non-generic enumeration reuses the generic path, so it also yields wrapped pairs.
            return GetEnumerator();
        }
    }
}
