/*
 * Exposes a remote IApplicationSpecificActions object locally. The item-set property and the
 * action invocation are forwarded by name as synchronous remote calls. The single change event is
 * stored here and fired when the remote side calls RaiseEvent with its name. Subscribing and
 * unsubscribing run under one lock and report to the base class so it can decide whether the proxy
 * stays alive or may be collected.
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
        private readonly object _eventHandlerLock = new object();

        public ApplicationSpecificActionsRemoteProxy(ObjectReference objectReference,
            IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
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
                    // Called after every added handler, handing the keep-alive decision to the
                    // base class.
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _applicationSpecificActionItemSetChanged -= value;

                    // CheckAllowCollection runs only once the last handler is gone; removing one
                    // of several handlers leaves the delegate non-null and skips it.
                    if (_applicationSpecificActionItemSetChanged == null)
                        CheckAllowCollection();
                }
            }
        }

        Fdt.FdtList<ApplicationSpecificActionItem> IApplicationSpecificActions.ApplicationSpecificActionItemSet
        {
            get { return InvokePropertyGet<Fdt.FdtList<ApplicationSpecificActionItem>>("ApplicationSpecificActionItemSet"); }
        }

        void IApplicationSpecificActions.InvokeApplicationSpecificAction(int actionId)
        {
            InvokeSynchroneousMethodVoid("InvokeApplicationSpecificAction", actionId);
        }

        /// <summary>
        /// Maps an event name from the remote side to the stored delegate and passes it with the
        /// parameters to DoRaiseEvent; an unknown name returns null instead of raising anything.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate @delegate;

            switch (eventName)
            {
                case "ApplicationSpecificActionItemSetChanged":
                    @delegate = _applicationSpecificActionItemSetChanged;
                    break;
                default:
                    return null;
            }

            return DoRaiseEvent(@delegate, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // True while at least one handler is subscribed to the change event.
            return _applicationSpecificActionItemSetChanged != null;
        }
    }
}
