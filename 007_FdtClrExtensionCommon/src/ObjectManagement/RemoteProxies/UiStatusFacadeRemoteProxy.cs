/*
 * Presents IUiStatusFacade on a remote object: every status property and the device-status
 * Begin/End pair is fetched through the base-class invocation helpers by operation name, and no
 * value is kept locally. The eight events are held locally instead, one delegate field each.
 * Adding a handler calls CheckKeepAlive, and removing one calls CheckAllowCollection once that
 * event has no handlers left; both steps run under one lock shared by all sixteen accessors.
 * Incoming notifications arrive through RaiseEvent, which picks the field by event name and hands
 * it to DoRaiseEvent, while EventsIsRegisted reports whether any of the eight still has
 * subscribers.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using ChannelReference = System.String;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Mixes explicit interface members with public ones, so some members are reachable on the
    /// class type and others only through IUiStatusFacade.
    /// </summary>
    internal class UiStatusFacadeRemoteProxy : RemoteProxyBase, IUiStatusFacade
    {
        /// <summary>
        /// One multicast delegate per event; each is null while that event has no handlers, which
        /// both the remove accessors and EventsIsRegisted rely on.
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
        /// Shared by every add and remove accessor so that changing a field and the keep-alive or
        /// collection check that follows happen as one step with respect to the other accessors.
        /// </summary>
        private readonly object _eventHandlerLock = new object();
        public UiStatusFacadeRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event OnlineStateChangedEventHandler IUiStatusFacade.OnlineStateChanged
        {
            add
            {
                lock(_eventHandlerLock)
                { 
                    _onlineStateChanged += value;
                    // Called on every add, including when the event already had handlers, not only
                    // on the first.
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                { 
                    _onlineStateChanged -= value;
                    // Only this event is tested; others may still hold handlers at this point, and
                    // EventsIsRegisted is what reports across all eight. Removing a handler that
                    // was never added leaves the field as it was, so if the field was already null
                    // the check runs again.
                    if (_onlineStateChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        /// <summary>
        /// Same add/remove pattern as OnlineStateChanged, applied to its own field.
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

        /// <summary>
        /// The last of the eight events, handled like the others; adding a ninth event needs a
        /// field, accessors like these, a case in RaiseEvent and a term in EventsIsRegisted.
        /// </summary>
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

        /// <summary>
        /// Each getter makes a remote property read on every access; no value is kept in the proxy,
        /// so two reads in a row may differ.
        /// </summary>
        bool IUiStatusFacade.IsCommunicationAllowed
        {
            get
            {
                return InvokePropertyGet<bool>("IsCommunicationAllowed");
            }
        }

        OnlineState IUiStatusFacade.OnlineState
        {
            get
            {
                return InvokePropertyGet<OnlineState>("OnlineState");
            }
        }

        bool IUiStatusFacade.CommunicationInProgress
        {
            get
            {
                return InvokePropertyGet<bool>("CommunicationInProgress");
            }
        }

        DataSource IUiStatusFacade.DataSource
        {
            get
            {
                return InvokePropertyGet<DataSource>("DataSource");
            }
        }

        ModificationInDtm IUiStatusFacade.ModifiedInDtm
        {
            get
            {
                return InvokePropertyGet<ModificationInDtm>("ModifiedInDtm");
            }
        }

        /// <summary>
        /// Public rather than explicit, and the helper is asked for a nullable
        /// ModificationInDevice, so the result may be null.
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
        /// Despite its name, this proxy stores no status: each read is a fresh remote property
        /// call.
        /// </summary>
        public DeviceStatus CachedDeviceStatus
        {
            get
            {
                return InvokePropertyGet<DeviceStatus>("CachedDeviceStatus");
            }
        }

        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Uses the non-generic helper because the call carries no typed arguments besides
            // progress, callback and state.
            return InvokeBeginAsyncMethod("BeginReadDeviceStatus", progress, callback, asyncState);
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            // Pairs with BeginReadDeviceStatus; pass it the IAsyncResult that call returned.
            return InvokeEndAsyncMethod<DeviceStatus>("EndReadDeviceStatus", asyncResult);
        }


        /// <summary>
        /// Maps an incoming event name to the matching delegate field and passes that field, with
        /// the raw parameters, to DoRaiseEvent. The match is an exact, case-sensitive comparison
        /// against the event names, not the field names; for example "DataSourceChanged" selects
        /// _dataSourceChanged, while "datasourcechanged" falls to the default case.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            // Typed as MulticastDelegate so the eight unrelated delegate types fit one variable.
            MulticastDelegate handler;
            switch (eventName)
            {
                case "OnlineStateChanged":
                    // Fields are read without the lock; since delegates are immutable, the value
                    // read is a snapshot that later add or remove calls do not alter.
                    handler = _onlineStateChanged;
                    break;
                case "CommunicationInProgressChanged":
                    handler = _communicationInProgressChanged;
                    break;
                case "ModifiedInDtmChanged":
                    handler = _modifiedInDtmChanged;
                    break;
                case "ModifiedInDeviceChanged":
                    handler = _modifiedInDeviceChanged;
                    break;
                case "DataSourceChanged":
                    handler = _dataSourceChanged;
                    break;
                case "ParametersSummaryStateChanged":
                    handler = _parametersSummaryStateChanged;
                    break;
                case "ServiceModeActiveChanged":
                    handler = _serviceModeActiveChanged;
                    break;
                case "DeviceStatusChanged":
                    handler = _deviceStatusChanged;
                    break;
                default:
                    // Unknown names return null without reaching DoRaiseEvent; a known name whose
                    // field is null still reaches DoRaiseEvent, with a null handler.
                    return null;
            }
            return DoRaiseEvent(handler, parameters);
        }

        /// <summary>
        /// True as soon as any one of the eight fields is non-null, and evaluation stops at the
        /// first such field. The fields are read without taking _eventHandlerLock.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return _onlineStateChanged != null ||
            _communicationInProgressChanged != null ||
            _modifiedInDtmChanged != null ||
            _modifiedInDeviceChanged != null ||
            _dataSourceChanged != null ||
            _parametersSummaryStateChanged != null ||
            _serviceModeActiveChanged != null ||
            _deviceStatusChanged != null;
        }
    }
}
