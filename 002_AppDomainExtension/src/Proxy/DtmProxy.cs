/*
 * Presents a DTM living in another application domain as a local IDtm by forwarding each member to
 * its remoteable marshaller. Sub-interfaces come back as marshallers and are wrapped in new
 * proxies on every read. Local objects passed in, such as the frame, datasets and communication
 * channel, are wrapped in marshallers, and plain data travels in parameter carriers. Asynchronous
 * operations pair a caller-side callback holder with a caller-side result carrier that the
 * matching End call must receive. Events are relayed through one nested sink, registered with the
 * marshaller when the first handler is added and unregistered only by Disconnect.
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
using AppDomainExtension.Proxy;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for an object's IDtm in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmProxy : ProxyBase, IDtm
    {
        /// <summary>
        /// Stored as given; a null marshaller makes every later member throw
        /// NullReferenceException.
        /// </summary>
        internal DtmProxy(IDtmRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDtmRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // The event sink is unregistered and disconnected before the marshaller is
                // released; a RemotingException or AppDomainUnloadedException from either step
                // ends the method without error.
                DisconnectEventSink();
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        /// <summary>
        /// Like every sub-interface getter below, each read builds a new proxy around the returned
        /// marshaller, so repeated reads give distinct objects; a null marshaller yields null.
        /// </summary>
        public IDtmInformation DtmInformation
        {
            get
            {
                var value = WrappedMarshaller.DtmInformation;
                return value == null ? null : new DtmInformationProxy(value);
            }
        }

        public IDtmUiMessaging DtmUiMessaging
        {
            get
            {
                var value = WrappedMarshaller.DtmUiMessaging;
                return value == null ? null : new DtmUiMessagingProxy(value);
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                var value = WrappedMarshaller.HardwareInformation;
                return value == null ? null : new HardwareInformationProxy(value);
            }
        }

        public IOnlineOperation OnlineOperations
        {
            get
            {
                var value = WrappedMarshaller.OnlineOperations;
                return value == null ? null : new OnlineOperationProxy(value);
            }
        }

        public IChannels Channels
        {
            get
            {
                var value = WrappedMarshaller.Channels;
                return value == null ? null : new ChannelsProxy(value);
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                var value = WrappedMarshaller.DeviceData;
                return value == null ? null : new DeviceDataProxy(value);
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                var value = WrappedMarshaller.InstanceData;
                return value == null ? null : new InstanceDataProxy(value);
            }
        }

        public IFunction Functions
        {
            get
            {
                var value = WrappedMarshaller.Functions;
                return value == null ? null : new FunctionProxy(value);
            }
        }

        public ICommandFunction CommandFunction
        {
            get
            {
                var value = WrappedMarshaller.CommandFunction;
                return value == null ? null : new CommandFunctionProxy(value);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                var value = WrappedMarshaller.NetworkData;
                return value == null ? null : new NetworkDataProxy(value);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                var value = WrappedMarshaller.ProcessData;
                return value == null ? null : new ProcessDataProxy(value);
            }
        }

        public IProcessImage ProcessImage
        {
            get
            {
                var value = WrappedMarshaller.ProcessImage;
                return value == null ? null : new ProcessImageProxy(value);
            }
        }

        public IChildDtmEvents ChildDtmEvents
        {
            get
            {
                var value = WrappedMarshaller.ChildDtmEvents;
                return value == null ? null : new ChildDtmEventsProxy(value);
            }
        }

        public IComparison Comparison
        {
            get
            {
                var value = WrappedMarshaller.Comparison;
                return value == null ? null : new ComparisonProxy(value);
            }
        }

        public IReporting Reporting
        {
            get
            {
                var value = WrappedMarshaller.Reporting;
                return value == null ? null : new ReportingProxy(value);
            }
        }

        public INetworkInfoValidation NetworkInfoValidation
        {
            get
            {
                var value = WrappedMarshaller.NetworkInfoValidation;
                return value == null ? null : new NetworkInfoValidationProxy(value);
            }
        }

        public IPorts Ports
        {
            get
            {
                var value = WrappedMarshaller.Ports;
                return value == null ? null : new PortsProxy(value);
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                var value = WrappedMarshaller.DtmMessaging;
                return value == null ? null : new DtmMessagingProxy(value);
            }
        }

        public IInstanceCustomConfiguration InstanceCustomConfiguration
        {
            get
            {
                var value = WrappedMarshaller.InstanceCustomConfiguration;
                return value == null ? null : new InstanceCustomConfigurationProxy(value);
            }
        }

        public IDeviceCustomConfiguration DeviceCustomConfiguration
        {
            get
            {
                var value = WrappedMarshaller.DeviceCustomConfiguration;
                return value == null ? null : new DeviceCustomConfigurationProxy(value);
            }
        }

        public Version FdtVersion
        {
            get
            {
                // Returned straight from the marshaller with no carrier or proxy, as are
                // DtmSystemTag and DtmSystemGuiLabel below.
                return WrappedMarshaller.FdtVersion;
            }
        }

        public Guid DtmSystemTag
        {
            get
            {
                return WrappedMarshaller.DtmSystemTag;
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                return WrappedMarshaller.DtmSystemGuiLabel;
            }
            set
            {
                // Written straight through; nothing is cached here, so the getter always asks the
                // marshaller again.
                WrappedMarshaller.DtmSystemGuiLabel = value;
            }
        }

        public TypeInfo ActiveType
        {
            get
            {
                var value = WrappedMarshaller.ActiveType;
                // A null carrier gives null; otherwise Get unwraps the active TypeInfo.
                return value == null ? null : value.Get();
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                // The enum value is read and written straight through in both accessors.
                return WrappedMarshaller.TraceLevel;
            }
            set
            {
                WrappedMarshaller.TraceLevel = value;
            }
        }

        public void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, IFrame frame)
        {
            // The user info goes in a parameter carrier and the frame, unless null, in a
            // FrameMarshaller; the system tag and both strings pass unchanged.
            WrappedMarshaller.Init(dtmRootPath, dtmInitData, dtmSystemTag, ParameterCarrierFactory.Create(userInfo), frame == null ? null : new FrameMarshaller(frame));
        }

        public void InitData(Guid typeId, IDataset dataset)
        {
            // A null dataset stays null; otherwise it is wrapped in a DatasetMarshaller, as in
            // both LoadData overloads.
            WrappedMarshaller.InitData(typeId, dataset == null ? null : new DatasetMarshaller(dataset));
        }

        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            // The changed-topology list is packed into a parameter carrier, and isCloned passes
            // unchanged.
            WrappedMarshaller.LoadData(dataset == null ? null : new DatasetMarshaller(dataset), isCloned, ParameterCarrierFactory.Create(newChildTopology));
        }

        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            // This overload sends a new type id instead of a topology list and calls the
            // marshaller's matching overload.
            WrappedMarshaller.LoadData(newTypeId, dataset == null ? null : new DatasetMarshaller(dataset));
        }

        public IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A missing callback becomes an empty delegate so the holder always wraps one; every
            // Begin method here follows these four steps.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginConfiguration(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The holder is needed by the Begin call, but the caller-side carrier wraps that
            // call's result, so the carrier is attached to the holder afterwards.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndConfiguration(IAsyncResult asyncResult)
        {
            // Only the carrier from BeginConfiguration is accepted: another IAsyncResult throws
            // InvalidCastException, and null throws NullReferenceException.
            WrappedMarshaller.EndConfiguration(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public void Run()
        {
            WrappedMarshaller.Run();
        }

        public void EnableCommunication(ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode)
        {
            // A null channel stays null; otherwise it is wrapped in a
            // CommunicationChannelProxyMarshaller; the connect mode passes unchanged.
            WrappedMarshaller.EnableCommunication(parentCommunicationChannel == null ? null : new CommunicationChannelProxyMarshaller(parentCommunicationChannel), onlineConnectMode);
        }

        public void DisableCommunication()
        {
            WrappedMarshaller.DisableCommunication();
        }

        public IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginStopCommunication(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndStopCommunication(IAsyncResult asyncResult)
        {
            // Same cast rule as EndConfiguration; the argument must come from
            // BeginStopCommunication.
            WrappedMarshaller.EndStopCommunication(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // deleteInstance passes unchanged ahead of the progress holder.
            var calleeAsyncResult = WrappedMarshaller.BeginRelease(deleteInstance, progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            // Requires the carrier from BeginRelease, under the same cast rule.
            WrappedMarshaller.EndRelease(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
        {
            var result = WrappedMarshaller.GetDtmRoleAccess(roleId);
            // Each call wraps the role-access marshaller for roleId in a new proxy; null gives
            // null.
            return result == null ? null : new DtmRoleAccessProxy(result);
        }

        /// <summary>
        /// Guards the four handler fields and _eventSink; every add and remove accessor and
        /// DisconnectEventSink take it.
        /// </summary>
        private readonly object _eventLock = new object();
        /// <summary>
        /// Null until the first handler is added and again after DisconnectEventSink, so at most
        /// one sink is registered with the marshaller at a time.
        /// </summary>
        private EventSink _eventSink;

        /// <summary>
        /// Combined handlers for ActiveTypeChanged; the sink reads this field each time the other
        /// domain raises the event.
        /// </summary>
        private ActiveTypeChangedEventHandler _activeTypeChanged;

        public event ActiveTypeChangedEventHandler ActiveTypeChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _activeTypeChanged += value;
                    // Registers the sink on the first subscription to any of the four events;
                    // later adds find it in place and only extend the delegate.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler leaves the sink registered; only Disconnect
                    // unregisters it, and events arriving meanwhile see a null field and are
                    // dropped.
                    _activeTypeChanged -= value;
                }
            }
        }

        private OnlineStateChangedEventHandler _onlineStateChanged;

        public event OnlineStateChangedEventHandler OnlineStateChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _onlineStateChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _onlineStateChanged -= value;
                }
            }
        }

        private DeviceTypeCheckFinishedEventHandler _deviceTypeCheckFinished;

        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished
        {
            add
            {
                lock (_eventLock)
                {
                    _deviceTypeCheckFinished += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _deviceTypeCheckFinished -= value;
                }
            }
        }

        private CommunicationInProgressChangedEventHandler _communicationInProgressChanged;

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _communicationInProgressChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _communicationInProgressChanged -= value;
                }
            }
        }

        /// <summary>
        /// Must run with _eventLock held, as the add accessors do, so two first subscriptions
        /// cannot each create and register a sink.
        /// </summary>
        private void ConnectEventSink()
        {
            if (_eventSink == null)
            {
                _eventSink = new EventSink(this);
                WrappedMarshaller.AddEventSink(_eventSink);
            }
        }

        private void DisconnectEventSink()
        {
            // Takes the lock itself because its caller, Disconnect, does not hold it.
            lock (_eventLock)
            {
                if (_eventSink != null)
                {
                    // The sink is unregistered from the marshaller, then disconnected, then
                    // cleared, so a later subscription builds and registers a fresh one.
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IDtmEventSink
        {
            /// <summary>
            /// Back-reference used to read the proxy's private handler fields when an event
            /// arrives.
            /// </summary>
            private readonly DtmProxy _proxy;

            public EventSink(DtmProxy proxy)
            {
                _proxy = proxy;
            }

            public void ActiveTypeChanged(Guid dtmSystemTag, ParameterCarrier<TypeInfo> newTypeInfo)
            {
                // The field is read once into a local without the lock; a concurrent remove
                // replaces the field, not this delegate, so the null check and the call see the
                // same value.
                var handler = _proxy._activeTypeChanged;
                if (handler != null)
                {
                    // The carried TypeInfo is unwrapped with Get; a null carrier becomes a null
                    // argument.
                    handler(dtmSystemTag, newTypeInfo == null ? null : newTypeInfo.Get());
                }
            }

            public void OnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, ParameterCarrier<CommunicationError> communicationError)
            {
                var handler = _proxy._onlineStateChanged;
                if (handler != null)
                {
                    // onlineState passes unchanged; the error carrier is unwrapped, or gives null
                    // when none was sent.
                    handler(dtmSystemTag, onlineState, communicationError == null ? null : communicationError.Get());
                }
            }

            public void DeviceTypeCheckFinished(Guid dtmSystemTag, ParameterCarrier<DeviceTypeCheckResult> deviceTypeCheckResult)
            {
                var handler = _proxy._deviceTypeCheckFinished;
                if (handler != null)
                {
                    // A null result carrier becomes a null argument; otherwise Get unwraps it.
                    handler(dtmSystemTag, deviceTypeCheckResult == null ? null : deviceTypeCheckResult.Get());
                }
            }

            public void CommunicationInProgressChanged(Guid dtmSystemTag, bool communicationInProgress)
            {
                var handler = _proxy._communicationInProgressChanged;
                if (handler != null)
                {
                    // Both arguments are plain values and reach the handlers without unwrapping.
                    handler(dtmSystemTag, communicationInProgress);
                }
            }
        }
    }
}
