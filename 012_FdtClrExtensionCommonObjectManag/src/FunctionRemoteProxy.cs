/*
 * Proxies IFunction: FunctionInfo is read by name through InvokePropertyGet, and the single
 * FunctionsChanged event keeps its subscribers in a local field guarded by a lock. Adding a
 * handler calls CheckKeepAlive, a remove that empties the list calls CheckAllowCollection, and
 * RaiseEvent hands the field to DoRaiseEvent only when the incoming name is exactly
 * "FunctionsChanged".
 */
using System;
using Fdt.Dtm.Functions;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class FunctionRemoteProxy : RemoteProxyBase, IFunction
    {
        #region Private Fields

        /// <summary>
        /// Null while nobody is subscribed; EventsIsRegisted returns exactly this null test.
        /// </summary>
        private FunctionsChangedEventHandler _functionsChanged;

        private readonly object _eventHandlerLock = new object();

        #endregion

        #region Constructor

        public FunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IFunction Public Events

        event FunctionsChangedEventHandler IFunction.FunctionsChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                   // The list change and CheckKeepAlive run inside the same lock, so a concurrent
                   // remove cannot come between them.
                   _functionsChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                   _functionsChanged -= value;
                   if (_functionsChanged == null)
                        CheckAllowCollection();
                }
            }
        }

        #endregion

        #region IFunction Public Properties

        FunctionInfo IFunction.FunctionInfo
        {
            get { return InvokePropertyGet<FunctionInfo>("FunctionInfo"); }
        }

        #endregion

        #region RemoteProxyBase

        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate eventToRaise;
            switch (eventName)
            {
                case "FunctionsChanged":
                    eventToRaise = _functionsChanged;
                    break;
                default:
                    // Any other name returns null without raising anything.
                    return null;
            }

            return DoRaiseEvent(eventToRaise, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            return _functionsChanged != null;
        }

        #endregion
    }
}
