/*
 * Implements IDataSubset by forwarding its key, descriptor and data access to a DataSubsetProxy
 * held through the base class. DataSubsetDictionaryLifetimeWrapper creates these when it hands out
 * subsets. Reads and writes go to the proxy on every call, and the wrapper caches neither the
 * descriptor nor the bytes.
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
    /// Hands out an object's IDataSubset in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DataSubsetLifetimeWrapper : LifetimeWrapperBase<DataSubsetProxy>, IDataSubset
    {
        internal DataSubsetLifetimeWrapper(DataSubsetProxy proxy)
            : base(proxy)
        {
        }

        public string Key
        {
            get
            {
                return Proxy.Key;
            }
        }

        public string Descriptor
        {
            get
            {
                return Proxy.Descriptor;
            }
            set
            {
                // The setter writes through immediately, so a later get returns whatever the proxy
                // now holds.
                Proxy.Descriptor = value;
            }
        }

        public byte[] ReadData()
        {
            // The array the proxy returns is handed back without being copied here.
            return Proxy.ReadData();
        }

        public void WriteData(byte[] value)
        {
            // The caller's array, including null, is passed on without being copied here.
            Proxy.WriteData(value);
        }
    }
}
