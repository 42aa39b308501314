/*
 * Extends the control-function proxy with the non-modal UI surface: five state and action
 * properties read remotely by name, and three events whose local subscribers are stored in
 * delegate fields. Subscribing calls CheckKeepAlive, and the last unsubscription of an event calls
 * CheckAllowCollection. EventsIsRegisted reports whether any of the three fields still holds a
 * handler. Remote notifications enter through RaiseEvent, which maps the event name to one field
 * and hands it to DoRaiseEvent.
 */
using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Ui;
using Fdt.ClrExtension.Common.Messages;
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    class DtmUiFunctionNonModalRemoteProxy : DtmUiControlFunctionRemoteProxy, IDtmUiFunctionNonModal
    {
        #region Variables

        /// <summary>
        /// Each field is null while no handler is attached; those nulls are what the remove
        /// accessors and EventsIsRegisted check.
        /// </summary>
        private DataSourceChangedHandler _dataSourceChanged;
        private ParametersSummaryStateChangedHandler _parametersSummaryStateChanged;
        private ServiceModeActiveChangedHandler _serviceModeActiveChanged;

        /// <summary>
        /// This lock is private to this class, so it guards only these three event fields. The DTM
        /// proxy's events use a separate lock of their own.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        #endregion
        #region constructor

        public DtmUiFunctionNonModalRemoteProxy(ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion Constructor

        #region IDtmUiFunctionNonModal Members

        event DataSourceChangedHandler IDtmUiFunctionNonModal.DataSourceChanged
        {
            add
            {
                // Adding the handler and the keep-alive check run under one lock, so a concurrent
                // remove on this proxy cannot slip between them. The other two events repeat this.
                lock (_eventHandlerLock)
                {
                    _dataSourceChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _dataSourceChanged -= value;

                    // CheckAllowCollection runs only once this event has no handlers left.
                    // Removing a handler that was never added leaves a null field null and still
                    // calls it.
                    if (_dataSourceChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event ParametersSummaryStateChangedHandler IDtmUiFunctionNonModal.ParametersSummaryStateChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _parametersSummaryStateChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _parametersSummaryStateChanged -= value;

                    if (_parametersSummaryStateChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event ServiceModeActiveChangedHandler IDtmUiFunctionNonModal.ServiceModeActiveChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _serviceModeActiveChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _serviceModeActiveChanged -= value;

                    if (_serviceModeActiveChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        /// <summary>
        /// Each of these properties is read remotely on every access. Nothing in this class keeps a
        /// copy of the operation mode, summary state, data source or action sets.
        /// </summary>
        UiOperationMode IDtmUiFunctionNonModal.OperationMode
        {
            get { return InvokePropertyGet<UiOperationMode>("OperationMode"); }
        }

        ParametersSummaryState IDtmUiFunctionNonModal.CurrentParameterSummaryState
        {
            get { return InvokePropertyGet<ParametersSummaryState>("CurrentParameterSummaryState"); }
        }

        DataSource IDtmUiFunctionNonModal.CurrentDataSource
        {
            get { return InvokePropertyGet<DataSource>("CurrentDataSource"); }
        }

        IApplicationSpecificActions IDtmUiFunctionNonModal.CustomActions
        {
            get { return InvokePropertyGet<IApplicationSpecificActions>("CustomActions"); }
        }

        IStandardActions IDtmUiFunctionNonModal.StandardActions
        {
            get { return InvokePropertyGet<IStandardActions>("StandardActions"); }
        }

        /// <summary>
        /// Chooses one of three fields by event name and passes its current value on; any other
        /// name returns null. Example: "ServiceModeActiveChanged" selects
        /// _serviceModeActiveChanged. The delegate read here is what DoRaiseEvent receives, so a
        /// handler added after this read is not part of that notification.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate multicastDelegate;
            switch (eventName)
            {
                case "DataSourceChanged":
                    multicastDelegate = _dataSourceChanged;
                    break;
                case "ParametersSummaryStateChanged":
                    multicastDelegate = _parametersSummaryStateChanged;
                    break;
                case "ServiceModeActiveChanged":
                    multicastDelegate = _serviceModeActiveChanged;
                    break;
                default:
                    return null;
            }

            return DoRaiseEvent(multicastDelegate, parameters);
        }

        /// <summary>
        /// Covers only the three events declared in this class.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return _dataSourceChanged != null || _parametersSummaryStateChanged != null || _serviceModeActiveChanged != null;
        }

        #endregion
    }
}
