/*
 * Implements the UI status facade by forwarding each call to the remote target object through the
 * base-class helpers in RemoteProxyBase. Each call is named by a string. Property reads go through
 * InvokePropertyGet, and the device status read is split into a Begin/End pair. Eight event
 * handler fields are kept locally. Adding a handler calls CheckKeepAlive, and removing the last
 * handler of an event calls CheckAllowCollection. RaiseEvent looks up the stored delegate by event
 * name and passes it to DoRaiseEvent, and EventsIsRegisted reports to the base class whether any
 * of the eight fields still holds a subscriber.
 */
using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm;
using Fdt.Dtm.Ui;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.DataAccess;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Class animplement #IUiStatusFacade functionality on remote side of ClrExtension.
    /// Uses given #IGenericInvocation instance to transmit method calls to the
    /// the configured TargetObject and processes the result of these method calls.
    /// </summary>
    internal class UiStatusFacadeRemoteProxy : RemoteProxyBase,IUiStatusFacade
    {
        /// <summary>
        /// Subscriber lists for the eight facade events, one field per event. A field is null while
        /// that event has no subscriber, and RaiseEvent and EventsIsRegisted both rely on that.
        /// </summary>
        private OnlineStateChangedEventHandler _onlineStateChanged;
        private CommunicationInProgressChangedEventHandler _communicationInProgressChanged;
        private ModifiedInDtmChangedEventHandler _modifiedInDtmChanged;
        private ModifiedInDeviceChangedEventHandler _modifiedInDeviceChanged;
        private DataSourceChangedHandler _dataSourceChanged;
        private ParametersSummaryStateChangedHandler _parametersSummaryStateChanged;
        private ServiceModeActiveChangedHandler _serviceModeActiveChanged;
        private DeviceStatusChangedEventHandler _deviceStatusChanged;
        /// <summary>
        /// Serialises the add and remove accessors so that changing a handler field and the
        /// following CheckKeepAlive or CheckAllowCollection call happen as one step for all eight
        /// events.
        /// </summary>
        private readonly object _eventHandlerLock = new object();
        
        /// <summary>
        /// Initializes a new instance of the <see cref="UiStatusFacadeRemoteProxy"/> class.
        /// </summary>
        /// <param name="objectReference">The object reference.</param>
        /// <param name="managedObjectTable">The managed object table.</param>
        /// <param name="remoteInvocation">The remote invocation.</param>
        public UiStatusFacadeRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation):
            base(objectReference, managedObjectTable, remoteInvocation)
        { 
        }

        #region #IUiStatusFacade Event handling
        
        event OnlineStateChangedEventHandler IUiStatusFacade.OnlineStateChanged
        {
            // CheckKeepAlive is called on every add, even when the field does not change, for
            // example when value is null. Every other event below follows the same add pattern.
            add
            {
                lock (_eventHandlerLock)
                {
                    _onlineStateChanged += value;
                    CheckKeepAlive();
                }
            }
            // CheckAllowCollection is called only when this field has become null after the
            // removal. Removing a handler that was never added to an already empty field still
            // leads to a call.
            remove
            {
                lock (_eventHandlerLock)
                {
                    _onlineStateChanged -= value;
                    if (_onlineStateChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        /// <summary>
        /// Uses the same locked add and remove pattern as OnlineStateChanged, with its own field.
        /// </summary>
        event CommunicationInProgressChangedEventHandler IUiStatusFacade.CommunicationInProgressChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _communicationInProgressChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _communicationInProgressChanged -= value;
                    if (_communicationInProgressChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event ModifiedInDtmChangedEventHandler IUiStatusFacade.ModifiedInDtmChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _modifiedInDtmChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _modifiedInDtmChanged -= value;
                    if (_modifiedInDtmChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event ModifiedInDeviceChangedEventHandler IUiStatusFacade.ModifiedInDeviceChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _modifiedInDeviceChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _modifiedInDeviceChanged -= value;
                    if (_modifiedInDeviceChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event DataSourceChangedHandler IUiStatusFacade.DataSourceChanged
        {
            add
            {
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
                    if (_dataSourceChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event ParametersSummaryStateChangedHandler IUiStatusFacade.ParametersSummaryStateChanged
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

        event ServiceModeActiveChangedHandler IUiStatusFacade.ServiceModeActiveChanged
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

        event DeviceStatusChangedEventHandler IUiStatusFacade.DeviceStatusChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _deviceStatusChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _deviceStatusChanged -= value;
                    if (_deviceStatusChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        #endregion

        #region #IUiStatusFacade Members

        /// <summary>
        /// Retrieves the boolean value for #IUiStatusFacade#IsCommunicationAllowed property
        /// </summary>
        /// <value>
        /// 	<c>true</c> if is communication allowed; otherwise, <c>false</c>.
        /// </value>
        bool IUiStatusFacade.IsCommunicationAllowed
        {
            get
            {
                // The string passed here must match the member name on the remote target, because
                // the base helper looks up the call by that name.
                return InvokePropertyGet<bool>("IsCommunicationAllowed");
            }
        }

        /// <summary>
        /// Retrieves the #IUiStatusFacade#OnlineState property
        /// </summary>
        /// <value>The state of the online.</value>
        OnlineState IUiStatusFacade.OnlineState
        {
            get
            {
                return InvokePropertyGet<OnlineState>("OnlineState");
            }
        }

        /// <summary>
        /// Retrieves the #IUiStatusFacade#CommunicationInProgress property
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [communication in progress]; otherwise, <c>false</c>.
        /// </value>
        bool IUiStatusFacade.CommunicationInProgress
        {
            get
            {
                return InvokePropertyGet<bool>("CommunicationInProgress");
            }
        }

        /// <summary>
        /// Retrieves the #IUiStatusFacade#DataSource property
        /// </summary>
        /// <value>The data source.</value>
        DataSource IUiStatusFacade.DataSource
        {
            get
            {
                return InvokePropertyGet<DataSource>("DataSource");
            }
        }

        /// <summary>
        /// Forwarded in the same way as the properties above. This member has no local cache, so
        /// every read is a remote call.
        /// </summary>
        ModificationInDtm IUiStatusFacade.ModifiedInDtm
        {
            get
            {
                return InvokePropertyGet<ModificationInDtm>("ModifiedInDtm");
            }
        }

        /// <summary>
        /// Public and nullable, so a null value coming back from the remote side reaches the caller
        /// as an empty ModificationInDevice?.
        /// </summary>
        public ModificationInDevice? ModifiedInDevice
        {
            get
            {
                return InvokePropertyGet<ModificationInDevice?>("ModifiedInDevice");
            }
        }

        ParametersSummaryState IUiStatusFacade.ParameterSummaryState
        {
            get
            {
                return InvokePropertyGet<ParametersSummaryState>("ParameterSummaryState");
            }
        }

        bool IUiStatusFacade.ServiceModeIsActive
        {
            get
            {
                return InvokePropertyGet<bool>("ServiceModeIsActive");
            }
        }

        /// <summary>
        /// Declared public rather than as an explicit interface member, so it can also be read on
        /// the proxy class itself. Each read still makes a remote call.
        /// </summary>
        public string ServiceModeDescriptor
        {
            get
            {
                return InvokePropertyGet<string>("ServiceModeDescriptor");
            }
        }


        public bool SupportsOnlineOperation
        {
            get
            {
                return InvokePropertyGet<bool>("SupportsOnlineOperation");
            }
        }

        /// <summary>
        /// Despite the name, the value is fetched remotely on every get. It is not held in this
        /// proxy.
        /// </summary>
        public DeviceStatus CachedDeviceStatus
        {
            get
            {
                 return InvokePropertyGet<DeviceStatus>("CachedDeviceStatus");
            }
        }
        #endregion
    
        #region IUiStatusFacade Member

        /// <summary>
        /// Sends no arguments besides the progress callback, the completion callback and the state,
        /// which is why the non-generic Begin helper is used.
        /// </summary>
        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginReadDeviceStatus", progress, callback, asyncState);
        }

        /// <summary>
        /// Expects the IAsyncResult that BeginReadDeviceStatus returned and yields the DeviceStatus
        /// result from the remote call.
        /// </summary>
        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<DeviceStatus>("EndReadDeviceStatus", asyncResult);
        }

        #endregion

        /// <summary>
        /// Raises the event.
        /// </summary>
        /// <param name="eventName">Name of the event.</param>
        /// <param name="parameters">The parameters.</param>
        /// <returns></returns>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            // Called from the base class for events coming from the remote side. The switch maps
            // the event name to the matching handler field.
            MulticastDelegate eventHandler;
            switch (eventName)
            {
                case "OnlineStateChanged":
                    // Reads the field into a local without taking _eventHandlerLock. Delegates are
                    // immutable, so handlers removed after this read still receive this call.
                    eventHandler = _onlineStateChanged;
                    break;
                case "CommunicationInProgressChanged":
                    eventHandler = _communicationInProgressChanged;
                    break;
                case "ModifiedInDtmChanged":
                    eventHandler = _modifiedInDtmChanged;
                    break;
                case "ModifiedInDeviceChanged":
                     eventHandler = _modifiedInDeviceChanged;
                    break;
                case "DataSourceChanged":
                     eventHandler = _dataSourceChanged;
                    break;
                case "ParametersSummaryStateChanged":
                     eventHandler = _parametersSummaryStateChanged;
                    break;
                case "ServiceModeActiveChanged":
                     eventHandler = _serviceModeActiveChanged;
                    break;
                case "DeviceStatusChanged":
                     eventHandler = _deviceStatusChanged;
                    break;
                // An unknown event name returns null, and no handler is invoked.
                default:
                    return null;
            }

            // A known event with no subscriber still reaches DoRaiseEvent, with a null
            // eventHandler.
            return DoRaiseEvent(eventHandler, parameters);
        }

        /// <summary>
        /// Returns true when at least one of the eight fields is non-null. For example, if only
        /// DeviceStatusChanged has a subscriber, the result is true. The fields are read without
        /// _eventHandlerLock.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return _onlineStateChanged   != null ||
                   _communicationInProgressChanged != null ||
                   _modifiedInDtmChanged   != null ||
                    _modifiedInDeviceChanged != null ||
                   _dataSourceChanged  != null || 
                 _parametersSummaryStateChanged != null ||
                 _serviceModeActiveChanged != null ||
                 _deviceStatusChanged != null;
        }
    }
}
