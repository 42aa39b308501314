/*
 * Exposes a wrapped IStandardActions object to another application domain. Callers can read the
 * action item set, invoke actions by id and register remote sinks for item set changes. The
 * marshaller subscribes to the real StandardActionItemSetChanged event only while at least one
 * sink is registered, and passes each event on to every registered sink. A lock on the sink list
 * itself guards it, and AddEventSink, RemoveEventSink and the event handler all share that lock.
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
    /// Offers an object's IStandardActions across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class StandardActionsMarshaller : MarshallerBase<IStandardActions>, IStandardActionsRemoteable
    {
        internal StandardActionsMarshaller(IStandardActions realObject)
            : base(realObject)
        {
        }

        public ParameterCarrier<FdtList<StandardActionItem>> ActionItemSet
        {
            get
            {
                // Read fresh on every get and wrapped in a new carrier.
                var value = RealObject.ActionItemSet;
                return ParameterCarrierFactory.Create(value);
            }
        }

        public void InvokeStandardAction(StandardActionId actionId)
        {
            // The id is a plain value and is forwarded without unwrapping.
            RealObject.InvokeStandardAction(actionId);
        }

        /// <summary>
        /// Sinks are kept in order of addition and duplicates are kept, so a sink added twice is
        /// notified twice per event.
        /// </summary>
        private readonly List<IStandardActionsEventSink> _eventSinks = new List<IStandardActionsEventSink>();

        public void AddEventSink(IStandardActionsEventSink sink)
        {
            lock (_eventSinks)
            {
                // Only the first sink subscribes. For example, adding A then B subscribes once,
                // and removing A leaves one sink. Removing B then drops the count to zero and
                // unsubscribes.
                if (_eventSinks.Count == 0)
                {
                    RealObject.StandardActionItemSetChanged += HandleStandardActionItemSetChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IStandardActionsEventSink sink)
        {
            lock (_eventSinks)
            {
                // List.Remove drops only the first matching entry, so a sink added twice needs two
                // removals.
                _eventSinks.Remove(sink);
                if (_eventSinks.Count == 0)
                {
                    RealObject.StandardActionItemSetChanged -= HandleStandardActionItemSetChanged;
                }
            }
        }

        private void HandleStandardActionItemSetChanged(FdtList<StandardActionItem> newActionItemSet)
        {
            IStandardActionsEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The list is copied under the lock and the sinks are called outside it, so the
                // lock is not held while sinks run. Sinks added or removed during a notification
                // only affect later events.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // Each sink gets its own carrier. An exception from one sink ends the loop, so the
                // sinks after it miss that event.
                eventSink.StandardActionItemSetChanged(ParameterCarrierFactory.Create(newActionItemSet));
            }
        }
    }
}
