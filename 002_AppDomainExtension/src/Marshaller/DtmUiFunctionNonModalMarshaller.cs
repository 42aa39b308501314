/*
 * Exposes a non-modal DTM UI function to another application domain, adding to the members
 * inherited from DtmUiControlFunctionMarshaller. Plain-value properties read straight through the
 * wrapped object, while the two action properties wrap each non-null result in its own marshaller.
 * Remote listeners register as event sinks: the first registration hooks three events of the
 * wrapped object, removing the last one unhooks them, and each handler forwards its event to a
 * snapshot of the registered sinks.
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
    /// Offers an object's IDtmUiFunctionNonModal across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmUiFunctionNonModalMarshaller : DtmUiControlFunctionMarshaller, IDtmUiFunctionNonModalRemoteable
    {
        internal DtmUiFunctionNonModalMarshaller(IDtmUiFunctionNonModal realObject)
            : base(realObject)
        {
        }

        public UiOperationMode OperationMode
        {
            get
            {
                // The base exposes RealObject as a broader type, so each member casts it back; the
                // constructor accepts only IDtmUiFunctionNonModal, so the cast holds for objects
                // built here.
                return ((IDtmUiFunctionNonModal)RealObject).OperationMode;
            }
        }

        public ParametersSummaryState CurrentParameterSummaryState
        {
            get
            {
                return ((IDtmUiFunctionNonModal)RealObject).CurrentParameterSummaryState;
            }
        }

        public DataSource CurrentDataSource
        {
            get
            {
                return ((IDtmUiFunctionNonModal)RealObject).CurrentDataSource;
            }
        }

        public IApplicationSpecificActionsRemoteable CustomActions
        {
            get
            {
                var value = ((IDtmUiFunctionNonModal)RealObject).CustomActions;
                // A null action set stays null; otherwise every read builds a new
                // ApplicationSpecificActionsMarshaller, so two reads give two distinct proxies
                // over the same object.
                return value == null ? null : new ApplicationSpecificActionsMarshaller(value);
            }
        }

        public IStandardActionsRemoteable StandardActions
        {
            get
            {
                var value = ((IDtmUiFunctionNonModal)RealObject).StandardActions;
                return value == null ? null : new StandardActionsMarshaller(value);
            }
        }

        /// <summary>
        /// Registered sinks, and also the lock object that guards both the list and the hooking of
        /// the wrapped object's events. A sink added twice is stored twice and is called twice per
        /// event.
        /// </summary>
        private readonly List<IDtmUiFunctionNonModalEventSink> _eventSinks = new List<IDtmUiFunctionNonModalEventSink>();

        public void AddEventSink(IDtmUiFunctionNonModalEventSink sink)
        {
            lock (_eventSinks)
            {
                // Subscribing only when the list goes from empty to one entry attaches each
                // handler once, however many sinks register.
                if (_eventSinks.Count == 0)
                {
                    ((IDtmUiFunctionNonModal)RealObject).DataSourceChanged += HandleDataSourceChanged;
                    ((IDtmUiFunctionNonModal)RealObject).ParametersSummaryStateChanged += HandleParametersSummaryStateChanged;
                    ((IDtmUiFunctionNonModal)RealObject).ServiceModeActiveChanged += HandleServiceModeActiveChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IDtmUiFunctionNonModalEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // Example: with sinks A and B, removing A keeps the handlers and removing B
                // detaches all three. Removing an unknown sink while the list is already empty
                // also reaches this branch.
                if (_eventSinks.Count == 0)
                {
                    ((IDtmUiFunctionNonModal)RealObject).DataSourceChanged -= HandleDataSourceChanged;
                    ((IDtmUiFunctionNonModal)RealObject).ParametersSummaryStateChanged -= HandleParametersSummaryStateChanged;
                    ((IDtmUiFunctionNonModal)RealObject).ServiceModeActiveChanged -= HandleServiceModeActiveChanged;
                }
            }
        }

        private void HandleDataSourceChanged(DataSource newDataSource)
        {
            IDtmUiFunctionNonModalEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The list is copied under the lock and the sinks are called outside it, so a sink
                // that adds or removes sinks during its callback does not change the collection
                // being iterated, and no lock is held while sinks run.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // If one sink throws, the loop ends, the later sinks miss this event, and the
                // exception goes back to whatever raised DataSourceChanged.
                eventSink.DataSourceChanged(newDataSource);
            }
        }

        private void HandleParametersSummaryStateChanged(ParametersSummaryState newSummaryState)
        {
            IDtmUiFunctionNonModalEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.ParametersSummaryStateChanged(newSummaryState);
            }
        }

        private void HandleServiceModeActiveChanged(bool serviceModeIsActive, string descriptor)
        {
            IDtmUiFunctionNonModalEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.ServiceModeActiveChanged(serviceModeIsActive, descriptor);
            }
        }
    }
}
