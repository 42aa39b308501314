/*
 * Exposes an IApplicationSpecificActions object, living in its own application domain, to callers
 * in another domain. Values going out are packed with ParameterCarrierFactory.Create, and incoming
 * calls are forwarded to RealObject. Change notifications are relayed through a list of event
 * sinks. The handler is attached to the real object's event when the first sink is added and
 * detached when the last one is removed, so the real object holds this handler only while at least
 * one sink is registered.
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
    /// Offers an object's IApplicationSpecificActions across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ApplicationSpecificActionsMarshaller : MarshallerBase<IApplicationSpecificActions>, IApplicationSpecificActionsRemoteable
    {
        internal ApplicationSpecificActionsMarshaller(IApplicationSpecificActions realObject)
            : base(realObject)
        {
        }

        public ParameterCarrier<FdtList<ApplicationSpecificActionItem>> ApplicationSpecificActionItemSet
        {
            get
            {
                // The item set is read from the real object on every access, so each read yields a
                // fresh carrier.
                var value = RealObject.ApplicationSpecificActionItemSet;
                return ParameterCarrierFactory.Create(value);
            }
        }

        public void InvokeApplicationSpecificAction(int actionId)
        {
            // The action id is passed on unchecked. Its meaning is left to the real object.
            RealObject.InvokeApplicationSpecificAction(actionId);
        }

        /// <summary>
        /// Registered sinks, guarded by locking the list itself. Duplicates are allowed: a sink
        /// added twice is called twice and needs two removals.
        /// </summary>
        private readonly List<IApplicationSpecificActionsEventSink> _eventSinks = new List<IApplicationSpecificActionsEventSink>();

        public void AddEventSink(IApplicationSpecificActionsEventSink sink)
        {
            lock (_eventSinks)
            {
                // The count is checked before Add, so the handler is attached only on the change
                // from zero sinks to one, however many sinks follow.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ApplicationSpecificActionItemSetChanged += HandleApplicationSpecificActionItemSetChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IApplicationSpecificActionsEventSink sink)
        {
            lock (_eventSinks)
            {
                // List.Remove takes out only the first matching entry and does nothing if the sink
                // is absent.
                _eventSinks.Remove(sink);
                // The count is tested after removal, so the handler is detached only when the list
                // has become empty.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ApplicationSpecificActionItemSetChanged -= HandleApplicationSpecificActionItemSetChanged;
                }
            }
        }

        private void HandleApplicationSpecificActionItemSetChanged(FdtList<ApplicationSpecificActionItem> newActionItemSet)
        {
            IApplicationSpecificActionsEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The sinks are copied under the lock and called outside it. This way sinks can be
                // added or removed during a notification without altering the loop.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // Each sink gets its own carrier, created from the new item set. An exception
                // thrown by one sink ends the loop, and the later sinks are not called.
                eventSink.ApplicationSpecificActionItemSetChanged(ParameterCarrierFactory.Create(newActionItemSet));
            }
        }
    }
}
