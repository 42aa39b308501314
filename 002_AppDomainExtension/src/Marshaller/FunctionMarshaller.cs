/*
 * Exposes an IFunction object to another application domain. FunctionInfo is read from the wrapped
 * object and returned in a ParameterCarrier. Remote listeners register as event sinks.
 * FunctionsChanged on the wrapped object is hooked when the first sink arrives and unhooked when
 * the last one leaves, and each event is relayed to a snapshot of the registered sinks.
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
    /// Offers an object's IFunction across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class FunctionMarshaller : MarshallerBase<IFunction>, IFunctionRemoteable
    {
        internal FunctionMarshaller(IFunction realObject)
            : base(realObject)
        {
        }

        public ParameterCarrier<FunctionInfo> FunctionInfo
        {
            get
            {
                var value = RealObject.FunctionInfo;
                return ParameterCarrierFactory.Create(value);
            }
        }

        /// <summary>
        /// Registered sinks, and also the lock object for both the list and the event hook.
        /// Duplicates are kept, so a sink added twice receives each event twice.
        /// </summary>
        private readonly List<IFunctionEventSink> _eventSinks = new List<IFunctionEventSink>();

        public void AddEventSink(IFunctionEventSink sink)
        {
            lock (_eventSinks)
            {
                if (_eventSinks.Count == 0)
                {
                    RealObject.FunctionsChanged += HandleFunctionsChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IFunctionEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // This branch runs whenever the list is empty after a removal, including when a
                // sink that was never added is removed from an empty list.
                if (_eventSinks.Count == 0)
                {
                    RealObject.FunctionsChanged -= HandleFunctionsChanged;
                }
            }
        }

        private void HandleFunctionsChanged(Guid dtmSystemTag, FunctionInfo functions)
        {
            IFunctionEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The snapshot is taken under the lock and the sinks are called after it is
                // released, so a sink may add or remove sinks during its call.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // The DTM tag is passed as it is, while the function info gets a new carrier for
                // each sink.
                eventSink.FunctionsChanged(dtmSystemTag, ParameterCarrierFactory.Create(functions));
            }
        }
    }
}
