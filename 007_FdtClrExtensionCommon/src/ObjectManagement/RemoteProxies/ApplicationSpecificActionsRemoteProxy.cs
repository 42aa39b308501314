/*
 * Stands in locally for a remote set of application-specific actions. The item-set property read
 * and InvokeApplicationSpecificAction go out as named synchronous remote calls. The one event is
 * kept locally: its add and remove accessors call into the base class's keep-alive and collection
 * checks, and incoming remote events reach subscribers through RaiseEvent.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class ApplicationSpecificActionsRemoteProxy : RemoteProxyBase, IApplicationSpecificActions
    {
        private ApplicationSpecificActionHandler _applicationSpecificActionItemSetChanged;
        /// <summary>
        /// Guards the handler field together with the check that follows each change, so the null
        /// test after a removal sees the same state the check acts on.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        public ApplicationSpecificActionsRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event ApplicationSpecificActionHandler IApplicationSpecificActions.ApplicationSpecificActionItemSetChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _applicationSpecificActionItemSetChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _applicationSpecificActionItemSetChanged -= value;
                    // Removing from an already null field yields null, so CheckAllowCollection
                    // also runs when a handler that was never added is removed.
                    if (_applicationSpecificActionItemSetChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        FdtList<ApplicationSpecificActionItem> IApplicationSpecificActions.ApplicationSpecificActionItemSet
        {
            get { return InvokePropertyGet<FdtList<ApplicationSpecificActionItem>>("ApplicationSpecificActionItemSet"); }
        }

        void IApplicationSpecificActions.InvokeApplicationSpecificAction(int actionId)
        {
            InvokeSynchroneousMethodVoid("InvokeApplicationSpecificAction", actionId);
        }

        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate handler;
            // The field is read once into a local, and delegates are immutable, so handlers added
            // or removed during the raise do not affect it.
            switch (eventName)
            {
                case "ApplicationSpecificActionItemSetChanged":
                    handler = _applicationSpecificActionItemSetChanged;
                    break;
                default:
                    // Any event name other than the one this proxy declares returns null without
                    // raising anything.
                    return null;
            }
            return DoRaiseEvent(handler, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            return _applicationSpecificActionItemSetChanged != null;
        }
    }
}
