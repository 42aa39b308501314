/*
 * Lets another application domain read and change one local IDataSubset: its read-only Key, its
 * writable Descriptor and its byte content through ReadData and WriteData. Every member forwards
 * straight to the real object and nothing is cached in the marshaller, so each call reaches the
 * live subset.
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
    /// Offers an object's IDataSubset across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DataSubsetMarshaller : MarshallerBase<IDataSubset>, IDataSubsetRemoteable
    {
        internal DataSubsetMarshaller(IDataSubset realObject)
            : base(realObject)
        {
        }

        public string Key
        {
            get
            {
                return RealObject.Key;
            }
        }

        public string Descriptor
        {
            get
            {
                // Read on every access from the real subset.
                return RealObject.Descriptor;
            }
            set
            {
                // The new descriptor is handed on as given, with no check here.
                RealObject.Descriptor = value;
            }
        }

        public byte[] ReadData()
        {
            // Returns the array the real subset hands out; the marshaller makes no copy of its
            // own.
            return RealObject.ReadData();
        }

        public void WriteData(byte[] value)
        {
            // The array passes through unchanged, including null; any check on it is left to the
            // real subset.
            RealObject.WriteData(value);
        }
    }
}
