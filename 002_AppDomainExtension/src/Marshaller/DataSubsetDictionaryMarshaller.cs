/*
 * Exposes a local IDataSubsetDictionary, keyed by string, to another application domain. Subsets
 * leave as DataSubsetMarshaller objects created anew on each lookup, add or enumeration, so the
 * other side reaches the real subset through a fresh marshaller every time. A null subset stays
 * null and is not wrapped. Remove, Clear and ContainsKey are forwarded with their results
 * unchanged.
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
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers an object's IDataSubsetDictionary across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DataSubsetDictionaryMarshaller : MarshallerBase<IDataSubsetDictionary>, IDataSubsetDictionaryRemoteable
    {
        internal DataSubsetDictionaryMarshaller(IDataSubsetDictionary realObject)
            : base(realObject)
        {
        }

        public IDataSubsetRemoteable GetItem(string key)
        {
            // Goes through the real indexer, so a missing key behaves exactly as that indexer
            // does.
            var value = RealObject[key];
            return value == null ? null : new DataSubsetMarshaller(value);
        }

        public IDataSubsetRemoteable Add(string key, byte[] data)
        {
            // The real Add creates the subset from the key and bytes; a null result is returned as
            // null instead of being wrapped.
            var result = RealObject.Add(key, data);
            return result == null ? null : new DataSubsetMarshaller(result);
        }

        public IDataSubsetRemoteable Add(string key, byte[] data, string descriptor)
        {
            // Same as the two-argument Add, with the descriptor also handed to the real
            // dictionary.
            var result = RealObject.Add(key, data, descriptor);
            return result == null ? null : new DataSubsetMarshaller(result);
        }

        public bool Remove(string key)
        {
            return RealObject.Remove(key);
        }

        public void Clear()
        {
            RealObject.Clear();
        }

        public bool ContainsKey(string key)
        {
            return RealObject.ContainsKey(key);
        }

        public bool TryGetValue(string key, out IDataSubsetRemoteable value)
        {
            IDataSubset valueValue;
            var result = RealObject.TryGetValue(key, out valueValue);
            // The out value is wrapped whenever the real dictionary produced a non-null subset,
            // whatever flag it returned; a false result with a null subset yields false and null.
            value = valueValue == null ? null : new DataSubsetMarshaller(valueValue);
            return result;
        }

        public KeyValuePair<string, IDataSubsetRemoteable>[] GetItems()
        {
            // Copies the entries into an array at call time so the whole content crosses the
            // boundary in one call. Later additions or removals in the real dictionary do not
            // change the returned array, while each value's marshaller still wraps the subset it
            // was given.
            return RealObject.Select(it => new KeyValuePair<string, IDataSubsetRemoteable>(it.Key, it.Value == null ? null : new DataSubsetMarshaller(it.Value))).ToArray();
        }
    }
}
