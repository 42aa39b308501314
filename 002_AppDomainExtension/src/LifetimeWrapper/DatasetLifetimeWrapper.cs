/*
 * Implements IDataset over a DatasetProxy. The format id and the three transaction events pass
 * straight through, while InstanceData and BulkData are wrapped in
 * DataSubsetDictionaryLifetimeWrapper, so the subsets reached through them are wrappers too.
 * StartTransaction, CommitTransaction and CloseTransaction are forwarded in whatever order the
 * caller uses. The wrapper enforces no sequence and holds no lock state.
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
    /// Hands out an object's IDataset in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DatasetLifetimeWrapper : LifetimeWrapperBase<DatasetProxy>, IDataset
    {
        internal DatasetLifetimeWrapper(DatasetProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// All three transaction events attach handlers to the proxy's events, and removal needs
        /// the same delegate instance.
        /// </summary>
        public event TransactionStartedEventHandler TransactionStarted
        {
            add
            {
                Proxy.TransactionStarted += value;
            }
            remove
            {
                Proxy.TransactionStarted -= value;
            }
        }

        public event TransactionCommittedEventHandler TransactionCommitted
        {
            add
            {
                Proxy.TransactionCommitted += value;
            }
            remove
            {
                Proxy.TransactionCommitted -= value;
            }
        }

        public event TransactionClosedEventHandler TransactionClosed
        {
            add
            {
                Proxy.TransactionClosed += value;
            }
            remove
            {
                Proxy.TransactionClosed -= value;
            }
        }

        /// <summary>
        /// Both get and set go to the proxy on each call; nothing is stored here.
        /// </summary>
        public Guid FormatId
        {
            get
            {
                return Proxy.FormatId;
            }
            set
            {
                Proxy.FormatId = value;
            }
        }

        public IDataSubsetDictionary InstanceData
        {
            get
            {
                var value = Proxy.InstanceData;
                // Null stays null, and a non-null value must be a DataSubsetDictionaryProxy or the
                // cast throws InvalidCastException. Each read creates a new wrapper.
                return value == null ? null : new DataSubsetDictionaryLifetimeWrapper((DataSubsetDictionaryProxy)value);
            }
        }

        public IDataSubsetDictionary BulkData
        {
            get
            {
                var value = Proxy.BulkData;
                // Same wrapping rule as InstanceData.
                return value == null ? null : new DataSubsetDictionaryLifetimeWrapper((DataSubsetDictionaryProxy)value);
            }
        }

        public LockResult StartTransaction()
        {
            // The LockResult is returned unchanged and not inspected here, so later transaction
            // calls reach the proxy whatever it reports.
            return Proxy.StartTransaction();
        }

        public void CommitTransaction()
        {
            Proxy.CommitTransaction();
        }

        public void CloseTransaction(bool commitData)
        {
            // The commitData flag passes through unchanged.
            Proxy.CloseTransaction(commitData);
        }
    }
}
