/*
 * Serves as the cross-domain entry point to a local DTM. Property reads hand out the DTM's
 * sub-interfaces, each wrapped in a matching marshaller created on every read, so a caller moves
 * from this object to device data, channels, functions, comparison and the rest. Frame, dataset
 * and communication channel references from the other domain are wrapped in a proxy inside a
 * lifetime wrapper before the real DTM sees them, and ParameterCarrier arguments are unpacked.
 * Configuration, stop-communication and release use the begin/end carrier pattern without cancel.
 * Four DTM events are relayed to registered IDtmEventSink objects, and the real subscription is
 * kept only while sinks exist.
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
    /// Offers an object's IDtm across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmMarshaller : MarshallerBase<IDtm>, IDtmRemoteable
    {
        internal DtmMarshaller(IDtm realObject)
            : base(realObject)
        {
        }

        public IDtmInformationRemoteable DtmInformation
        {
            get
            {
                var value = RealObject.DtmInformation;
                // A new DtmInformationMarshaller is built for every read, so two reads yield two
                // distinct remote objects over the same real instance; a null from the real DTM
                // stays null.
                return value == null ? null : new DtmInformationMarshaller(value);
            }
        }

        public IDtmUiMessagingRemoteable DtmUiMessaging
        {
            get
            {
                var value = RealObject.DtmUiMessaging;
                // Same per-read wrapping as DtmInformation, producing a DtmUiMessagingMarshaller.
                return value == null ? null : new DtmUiMessagingMarshaller(value);
            }
        }

        public IHardwareInformationRemoteable HardwareInformation
        {
            get
            {
                var value = RealObject.HardwareInformation;
                // Wrapped in a new HardwareInformationMarshaller on each read; null stays null.
                return value == null ? null : new HardwareInformationMarshaller(value);
            }
        }

        public IOnlineOperationRemoteable OnlineOperations
        {
            get
            {
                var value = RealObject.OnlineOperations;
                // Wrapped in a new OnlineOperationMarshaller on each read; null stays null.
                return value == null ? null : new OnlineOperationMarshaller(value);
            }
        }

        public IChannelsRemoteable Channels
        {
            get
            {
                var value = RealObject.Channels;
                // Wrapped in a new ChannelsMarshaller on each read; null stays null.
                return value == null ? null : new ChannelsMarshaller(value);
            }
        }

        public IDeviceDataRemoteable DeviceData
        {
            get
            {
                var value = RealObject.DeviceData;
                // Each read creates a separate DeviceDataMarshaller with its own sink list, so
                // sinks added through the object from one read are not seen by the object from
                // another read, and each holds its own subscription to the real events.
                return value == null ? null : new DeviceDataMarshaller(value);
            }
        }

        public IInstanceDataRemoteable InstanceData
        {
            get
            {
                var value = RealObject.InstanceData;
                // Wrapped in a new InstanceDataMarshaller on each read; null stays null.
                return value == null ? null : new InstanceDataMarshaller(value);
            }
        }

        public IFunctionRemoteable Functions
        {
            get
            {
                var value = RealObject.Functions;
                // Wrapped in a new FunctionMarshaller on each read; null stays null.
                return value == null ? null : new FunctionMarshaller(value);
            }
        }

        public ICommandFunctionRemoteable CommandFunction
        {
            get
            {
                var value = RealObject.CommandFunction;
                return value == null ? null : new CommandFunctionMarshaller(value);
            }
        }

        public INetworkDataRemoteable NetworkData
        {
            get
            {
                var value = RealObject.NetworkData;
                return value == null ? null : new NetworkDataMarshaller(value);
            }
        }

        public IProcessDataRemoteable ProcessData
        {
            get
            {
                var value = RealObject.ProcessData;
                return value == null ? null : new ProcessDataMarshaller(value);
            }
        }

        public IProcessImageRemoteable ProcessImage
        {
            get
            {
                var value = RealObject.ProcessImage;
                return value == null ? null : new ProcessImageMarshaller(value);
            }
        }

        public IChildDtmEventsRemoteable ChildDtmEvents
        {
            get
            {
                var value = RealObject.ChildDtmEvents;
                return value == null ? null : new ChildDtmEventsMarshaller(value);
            }
        }

        public IComparisonRemoteable Comparison
        {
            get
            {
                var value = RealObject.Comparison;
                // The returned ComparisonMarshaller carries the comparison begin, cancel and end
                // calls; it is a new instance on each read.
                return value == null ? null : new ComparisonMarshaller(value);
            }
        }

        public IReportingRemoteable Reporting
        {
            get
            {
                var value = RealObject.Reporting;
                return value == null ? null : new ReportingMarshaller(value);
            }
        }

        public INetworkInfoValidationRemoteable NetworkInfoValidation
        {
            get
            {
                var value = RealObject.NetworkInfoValidation;
                return value == null ? null : new NetworkInfoValidationMarshaller(value);
            }
        }

        public IPortsRemoteable Ports
        {
            get
            {
                var value = RealObject.Ports;
                return value == null ? null : new PortsMarshaller(value);
            }
        }

        public IDtmMessagingRemoteable DtmMessaging
        {
            get
            {
                var value = RealObject.DtmMessaging;
                return value == null ? null : new DtmMessagingMarshaller(value);
            }
        }

        public IInstanceCustomConfigurationRemoteable InstanceCustomConfiguration
        {
            get
            {
                var value = RealObject.InstanceCustomConfiguration;
                // Wrapped in a new InstanceCustomConfigurationMarshaller on each read; null stays
                // null.
                return value == null ? null : new InstanceCustomConfigurationMarshaller(value);
            }
        }

        public IDeviceCustomConfigurationRemoteable DeviceCustomConfiguration
        {
            get
            {
                var value = RealObject.DeviceCustomConfiguration;
                // The returned DeviceCustomConfigurationMarshaller offers data info retrieval and
                // parameter enabling; it is a new instance on each read.
                return value == null ? null : new DeviceCustomConfigurationMarshaller(value);
            }
        }

        public Version FdtVersion
        {
            get
            {
                // Version and Guid values are returned as they are; no carrier is used for them.
                return RealObject.FdtVersion;
            }
        }

        public Guid DtmSystemTag
        {
            get
            {
                return RealObject.DtmSystemTag;
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                return RealObject.DtmSystemGuiLabel;
            }
            set
            {
                // The label is forwarded as given, with no check here.
                RealObject.DtmSystemGuiLabel = value;
            }
        }

        public ParameterCarrier<TypeInfo> ActiveType
        {
            get
            {
                var value = RealObject.ActiveType;
                // ActiveType is packed into a new ParameterCarrier on each read.
                return ParameterCarrierFactory.Create(value);
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                return RealObject.TraceLevel;
            }
            set
            {
                // The trace level is read from and written to the real DTM directly.
                RealObject.TraceLevel = value;
            }
        }

        public void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, ParameterCarrier<UserInfo> userInfo, IFrameRemoteable frame)
        {
            // The frame reference is wrapped in a FrameProxy and then a FrameLifetimeWrapper, and
            // user info is unpacked from its carrier; a null frame or a null carrier is passed on
            // as null. The system tag passes as a plain Guid.
            RealObject.Init(dtmRootPath, dtmInitData, dtmSystemTag, userInfo == null ? null : userInfo.Get(), frame == null ? null : new FrameLifetimeWrapper(new FrameProxy(frame)));
        }

        public void InitData(Guid typeId, IDatasetRemoteable dataset)
        {
            // The dataset is wrapped in a DatasetProxy inside a DatasetLifetimeWrapper, as in both
            // LoadData overloads.
            RealObject.InitData(typeId, dataset == null ? null : new DatasetLifetimeWrapper(new DatasetProxy(dataset)));
        }

        public void LoadData(IDatasetRemoteable dataset, bool isCloned, ParameterCarrier<FdtList<ChangedTopologyNodes>> newChildTopology)
        {
            // This overload also unpacks the changed child topology list from its carrier, a null
            // carrier giving a null list; isCloned passes through.
            RealObject.LoadData(dataset == null ? null : new DatasetLifetimeWrapper(new DatasetProxy(dataset)), isCloned, newChildTopology == null ? null : newChildTopology.Get());
        }

        public void LoadData(Guid newTypeId, IDatasetRemoteable dataset)
        {
            // This overload passes a new type id with the dataset instead of the clone flag and
            // topology.
            RealObject.LoadData(newTypeId, dataset == null ? null : new DatasetLifetimeWrapper(new DatasetProxy(dataset)));
        }

        public CalleAsyncResultCarrier BeginConfiguration(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // The optional progress holder is wrapped or passed as null, and the real call
            // receives a null state.
            var asyncResult = RealObject.BeginConfiguration(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // Marked ready only after the carrier has been registered, as in the other Begin
            // methods of this class.
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndConfiguration(CalleAsyncResultCarrier asyncResult)
        {
            // Resolves the carrier with true and completes the real configuration; no result value
            // is returned.
            RealObject.EndConfiguration(GetAsyncResult(asyncResult, true));
        }

        public void Run()
        {
            // Forwarded without arguments and without a carrier.
            RealObject.Run();
        }

        public void EnableCommunication(ICommunicationChannelProxyRemoteable parentCommunicationChannel, ConnectMode onlineConnectMode)
        {
            // The parent channel is wrapped in a CommunicationChannelProxyProxy inside a
            // CommunicationChannelProxyLifetimeWrapper; a null channel stays null and the connect
            // mode passes as it is.
            RealObject.EnableCommunication(parentCommunicationChannel == null ? null : new CommunicationChannelProxyLifetimeWrapper(new CommunicationChannelProxyProxy(parentCommunicationChannel)), onlineConnectMode);
        }

        public void DisableCommunication()
        {
            RealObject.DisableCommunication();
        }

        public CalleAsyncResultCarrier BeginStopCommunication(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Same begin sequence as BeginConfiguration, for stopping communication.
            var asyncResult = RealObject.BeginStopCommunication(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndStopCommunication(CalleAsyncResultCarrier asyncResult)
        {
            // Completes the stop through the carrier from BeginStopCommunication.
            RealObject.EndStopCommunication(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginRelease(bool deleteInstance, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // The deleteInstance flag is forwarded unchanged; the rest follows the begin sequence
            // above.
            var asyncResult = RealObject.BeginRelease(deleteInstance, progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndRelease(CalleAsyncResultCarrier asyncResult)
        {
            // Completes the release through the carrier from BeginRelease; exceptions from the
            // real End call reach the caller.
            RealObject.EndRelease(GetAsyncResult(asyncResult, true));
        }

        public IDtmRoleAccessRemoteable GetDtmRoleAccess(Guid roleId)
        {
            var result = RealObject.GetDtmRoleAccess(roleId);
            // A new DtmRoleAccessMarshaller is created per call for the given role id; a null from
            // the real DTM stays null.
            return result == null ? null : new DtmRoleAccessMarshaller(result);
        }

        /// <summary>
        /// Per-instance list locked on itself; duplicates are allowed, so a sink added twice is
        /// notified twice and has to be removed twice.
        /// </summary>
        private readonly List<IDtmEventSink> _eventSinks = new List<IDtmEventSink>();

        public void AddEventSink(IDtmEventSink sink)
        {
            lock (_eventSinks)
            {
                // All four real events are subscribed only when the first sink is added.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ActiveTypeChanged += HandleActiveTypeChanged;
                    RealObject.OnlineStateChanged += HandleOnlineStateChanged;
                    RealObject.DeviceTypeCheckFinished += HandleDeviceTypeCheckFinished;
                    RealObject.CommunicationInProgressChanged += HandleCommunicationInProgressChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IDtmEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // All four real events are detached once the list is empty after a removal.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ActiveTypeChanged -= HandleActiveTypeChanged;
                    RealObject.OnlineStateChanged -= HandleOnlineStateChanged;
                    RealObject.DeviceTypeCheckFinished -= HandleDeviceTypeCheckFinished;
                    RealObject.CommunicationInProgressChanged -= HandleCommunicationInProgressChanged;
                }
            }
        }

        private void HandleActiveTypeChanged(Guid dtmSystemTag, TypeInfo newTypeInfo)
        {
            IDtmEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // Delivery works on a copy taken under the lock, so sinks can change the list
                // during delivery; a sink removed meanwhile still gets the current event, and one
                // that throws stops delivery to the rest.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // The new TypeInfo is packed into a separate carrier for each sink.
                eventSink.ActiveTypeChanged(dtmSystemTag, ParameterCarrierFactory.Create(newTypeInfo));
            }
        }

        private void HandleOnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, CommunicationError communicationError)
        {
            IDtmEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // The online state is passed as it is, while the communication error is packed
                // into a separate carrier for each sink.
                eventSink.OnlineStateChanged(dtmSystemTag, onlineState, ParameterCarrierFactory.Create(communicationError));
            }
        }

        private void HandleDeviceTypeCheckFinished(Guid dtmSystemTag, DeviceTypeCheckResult deviceTypeCheckResult)
        {
            IDtmEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // The check result is packed into a separate carrier for each sink.
                eventSink.DeviceTypeCheckFinished(dtmSystemTag, ParameterCarrierFactory.Create(deviceTypeCheckResult));
            }
        }

        private void HandleCommunicationInProgressChanged(Guid dtmSystemTag, bool communicationInProgress)
        {
            IDtmEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // Only plain values are passed here, so no carrier is created.
                eventSink.CommunicationInProgressChanged(dtmSystemTag, communicationInProgress);
            }
        }
    }
}
