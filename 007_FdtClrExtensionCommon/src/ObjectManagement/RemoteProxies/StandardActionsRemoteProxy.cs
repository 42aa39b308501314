/*
 * Forwards the interface's property and method to the object on the other side through the base
 * class helpers, and keeps local subscribers of its one event in a private delegate. Adding a
 * subscriber calls CheckKeepAlive, and removing the last one calls CheckAllowCollection. Both run
 * under one lock, so the delegate and those calls stay in step.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Forwards IStandardActions to the remote object and raises its item-set-changed
    /// event on local subscribers.
    /// </summary>
    internal class StandardActionsRemoteProxy : RemoteProxyBase, IStandardActions
    {
        private StandardActionHandler _standardActionItemSetChanged;
        private readonly object _eventHandlerLock = new object();

        public StandardActionsRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event StandardActionHandler IStandardActions.StandardActionItemSetChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _standardActionItemSetChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _standardActionItemSetChanged -= value;
                    // Only the removal that leaves no subscriber reaches this; removing a handler
                    // that was never added leaves a non-null delegate unchanged.
                    if (_standardActionItemSetChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        FdtList<StandardActionItem> IStandardActions.ActionItemSet
        {
            get { return InvokePropertyGet<FdtList<StandardActionItem>>("ActionItemSet"); }
        }

        void IStandardActions.InvokeStandardAction(StandardActionId actionId)
        {
            InvokeSynchroneousMethodVoid("InvokeStandardAction", actionId);
        }

        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate handler;
            switch (eventName)
            {
                case "StandardActionItemSetChanged":
                    // The field is read once, so a remove on another thread after this read does
                    // not change the delegate being raised.
                    handler = _standardActionItemSetChanged;
                    break;
                default:
                    // An event name this proxy does not know raises nothing and yields null.
                    return null;
            }
            return DoRaiseEvent(handler, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // True while at least one subscriber is attached.
            return _standardActionItemSetChanged != null;
        }
    }
}
