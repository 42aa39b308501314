/*
 * Acts as the root interactor of a loaded DTM: it stands in for IDtm and routes every member
 * through a method interactor that the infrastructure service makes for that single use. Property
 * reads and writes go through property interactors, and lifecycle and communication calls through
 * synchronous call interactors. Configuration, stop communication and release run as Begin/End
 * pairs on async call interactors, which are disposed in End. Four DTM events are relayed through
 * private handlers that AddEventHandlers attaches and RemoveEventHandlers detaches.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;
using Fdt.Frame.Storage;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides the root interactor of a loaded DTM, which interacts IDtm.
    /// </summary>
    internal class DtmInteractor : RootInteractor<IDtm>, IDtm
    {
        /// <summary>
        /// The DTM interactor is the root of the interactors made for the objects it hands out.
        /// </summary>
        internal override DtmInteractor Root
        {
            // Returning this makes a DTM interactor its own root, so code that walks up through
            // Root stops here.
            get { return this; }
        }

        /// <summary>
        /// These public events are raised only by the private Invoke handlers below, after the
        /// wrapped DTM raises its matching event.
        /// </summary>
        public event ActiveTypeChangedEventHandler ActiveTypeChanged;

        public event OnlineStateChangedEventHandler OnlineStateChanged;

        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished;

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged;

        /// <summary>
        /// Like every other property getter here, this one makes a new property interactor per
        /// access and hands it the property name and a lambda over the wrapped getter. The wrapped
        /// value is therefore read fresh each time.
        /// </summary>
        public IDtmInformation DtmInformation
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmInformation", () => WrappedObject.DtmInformation);
            }
        }

        public IDtmUiMessaging DtmUiMessaging
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmUiMessaging", () => WrappedObject.DtmUiMessaging);
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("HardwareInformation", () => WrappedObject.HardwareInformation);
            }
        }

        public IOnlineOperation OnlineOperations
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("OnlineOperations", () => WrappedObject.OnlineOperations);
            }
        }

        /// <summary>
        /// The channel collection object comes back from PropertyGet as it is returned; this getter
        /// does not itself wrap it in a ChannelsInteractor.
        /// </summary>
        public IChannels Channels
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Channels", () => WrappedObject.Channels);
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DeviceData", () => WrappedObject.DeviceData);
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("InstanceData", () => WrappedObject.InstanceData);
            }
        }

        public IFunction Functions
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Functions", () => WrappedObject.Functions);
            }
        }

        public ICommandFunction CommandFunction
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("CommandFunction", () => WrappedObject.CommandFunction);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("NetworkData", () => WrappedObject.NetworkData);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ProcessData", () => WrappedObject.ProcessData);
            }
        }

        public IProcessImage ProcessImage
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ProcessImage", () => WrappedObject.ProcessImage);
            }
        }

        public IChildDtmEvents ChildDtmEvents
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ChildDtmEvents", () => WrappedObject.ChildDtmEvents);
            }
        }

        public IComparison Comparison
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Comparison", () => WrappedObject.Comparison);
            }
        }

        public IReporting Reporting
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Reporting", () => WrappedObject.Reporting);
            }
        }

        public INetworkInfoValidation NetworkInfoValidation
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("NetworkInfoValidation", () => WrappedObject.NetworkInfoValidation);
            }
        }

        public IPorts Ports
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Ports", () => WrappedObject.Ports);
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmMessaging", () => WrappedObject.DtmMessaging);
            }
        }

        public IInstanceCustomConfiguration InstanceCustomConfiguration
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("InstanceCustomConfiguration", () => WrappedObject.InstanceCustomConfiguration);
            }
        }

        public IDeviceCustomConfiguration DeviceCustomConfiguration
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DeviceCustomConfiguration", () => WrappedObject.DeviceCustomConfiguration);
            }
        }

        /// <summary>
        /// Value-type and string properties such as this one follow the same pattern as the
        /// sub-object getters above.
        /// </summary>
        public Version FdtVersion
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("FdtVersion", () => WrappedObject.FdtVersion);
            }
        }

        /// <summary>
        /// The tag returned here is the same kind of Guid that the wrapped DTM passes as the first
        /// argument of each event relayed below.
        /// </summary>
        public Guid DtmSystemTag
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmSystemTag", () => WrappedObject.DtmSystemTag);
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmSystemGuiLabel", () => WrappedObject.DtmSystemGuiLabel);
            }
            // The setter builds a new property interactor, just as the getter does, and passes a
            // lambda that assigns newValue to the wrapped property along with the incoming value.
            // The assignment happens inside PropertySet, not here.
            set
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                propertyInteractor.PropertySet("DtmSystemGuiLabel", newValue => WrappedObject.DtmSystemGuiLabel = newValue, value);
            }
        }

        public TypeInfo ActiveType
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ActiveType", () => WrappedObject.ActiveType);
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("TraceLevel", () => WrappedObject.TraceLevel);
            }
            // TraceLevel is one of only two properties on this interactor that can be written; its
            // setter follows the DtmSystemGuiLabel pattern.
            set
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                propertyInteractor.PropertySet("TraceLevel", newValue => WrappedObject.TraceLevel = newValue, value);
            }
        }

        /// <summary>
        /// Init forwards all five arguments, including the frame, to the wrapped Init. The explicit
        /// type arguments bind the wrapped method group to the five-parameter signature.
        /// </summary>
        public void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, IFrame frame)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<string, string, Guid, UserInfo, IFrame>(WrappedObject.Init, dtmRootPath, dtmInitData, dtmSystemTag, userInfo, frame);
        }

        public void InitData(Guid typeId, IDataset dataset)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<Guid, IDataset>(WrappedObject.InitData, typeId, dataset);
        }

        /// <summary>
        /// IDtm has two LoadData overloads, and WrappedObject.LoadData is a method group. The
        /// explicit type arguments on MethodCall pick which overload the delegate binds to: this
        /// one takes dataset, clone flag and new child topology.
        /// </summary>
        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<IDataset, bool, FdtList<ChangedTopologyNodes>>(WrappedObject.LoadData, dataset, isCloned, newChildTopology);
        }

        /// <summary>
        /// Here &lt;Guid, IDataset&gt; binds the second wrapped LoadData overload, the one that
        /// takes a new type id and a dataset.
        /// </summary>
        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<Guid, IDataset>(WrappedObject.LoadData, newTypeId, dataset);
        }

        /// <summary>
        /// The async call interactor returned here is the IAsyncResult that EndConfiguration later
        /// gets back through CheckAsyncResult.
        /// </summary>
        public IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginConfiguration, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// EndConfiguration returns nothing, so EndXyz only completes the call before the
        /// interactor is disposed; no value is passed back.
        /// </summary>
        public void EndConfiguration(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndConfiguration);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// Run takes no arguments, so the non-generic MethodCall overload is used.
        /// </summary>
        public void Run()
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(WrappedObject.Run);
        }

        /// <summary>
        /// The parent communication channel is forwarded as given, together with the connect mode.
        /// </summary>
        public void EnableCommunication(ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<ICommunicationChannelProxy, ConnectMode>(WrappedObject.EnableCommunication, parentCommunicationChannel, onlineConnectMode);
        }

        /// <summary>
        /// DisableCommunication is synchronous, unlike BeginStopCommunication below, which goes
        /// through an async call interactor.
        /// </summary>
        public void DisableCommunication()
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(WrappedObject.DisableCommunication);
        }

        /// <summary>
        /// Stopping communication has no Cancel member, so its async call interactor is released
        /// only by EndStopCommunication.
        /// </summary>
        public IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginStopCommunication, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void EndStopCommunication(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndStopCommunication);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// The deleteInstance flag is passed ahead of the progress callback to the wrapped
        /// BeginRelease, via the same BeginXyzPa path that the other plain-progress calls use.
        /// </summary>
        public IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginRelease, deleteInstance, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// Disposing after the wrapped EndRelease means the release interactor stays in existence
        /// until that End has returned.
        /// </summary>
        public void EndRelease(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndRelease);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// The last type argument of MethodCall is the result type, so the role access object from
        /// the wrapped DTM is returned to the caller.
        /// </summary>
        public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<Guid, IDtmRoleAccess>(WrappedObject.GetDtmRoleAccess, roleId);
        }

        /// <summary>
        /// Each relay handler makes a fresh event interactor. It passes the event name string, this
        /// interactor's public event, which is null when nobody has subscribed, and the wrapped
        /// event's arguments in their original order.
        /// </summary>
        private void InvokeActiveTypeChanged(Guid dtmSystemTag, TypeInfo newTypeInfo)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("ActiveTypeChanged", ActiveTypeChanged, dtmSystemTag, newTypeInfo);
        }

        /// <summary>
        /// The online state relay forwards three arguments: the tag, the new state and the
        /// communication error.
        /// </summary>
        private void InvokeOnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, CommunicationError communicationError)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("OnlineStateChanged", OnlineStateChanged, dtmSystemTag, onlineState, communicationError);
        }

        private void InvokeDeviceTypeCheckFinished(Guid dtmSystemTag, DeviceTypeCheckResult deviceTypeCheckResult)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("DeviceTypeCheckFinished", DeviceTypeCheckFinished, dtmSystemTag, deviceTypeCheckResult);
        }

        private void InvokeCommunicationInProgressChanged(Guid dtmSystemTag, bool communicationInProgress)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("CommunicationInProgressChanged", CommunicationInProgressChanged, dtmSystemTag, communicationInProgress);
        }

        /// <summary>
        /// Subscribes to all four wrapped events. Every handler added here has a matching -= in
        /// RemoveEventHandlers.
        /// </summary>
        protected override void AddEventHandlers()
        {
            WrappedObject.ActiveTypeChanged += InvokeActiveTypeChanged;
            WrappedObject.OnlineStateChanged += InvokeOnlineStateChanged;
            WrappedObject.DeviceTypeCheckFinished += InvokeDeviceTypeCheckFinished;
            WrappedObject.CommunicationInProgressChanged += InvokeCommunicationInProgressChanged;
        }

        /// <summary>
        /// Detaches with the same method groups that were attached, so the wrapped DTM drops every
        /// delegate pointing at this interactor.
        /// </summary>
        protected override void RemoveEventHandlers()
        {
            WrappedObject.ActiveTypeChanged -= InvokeActiveTypeChanged;
            WrappedObject.OnlineStateChanged -= InvokeOnlineStateChanged;
            WrappedObject.DeviceTypeCheckFinished -= InvokeDeviceTypeCheckFinished;
            WrappedObject.CommunicationInProgressChanged -= InvokeCommunicationInProgressChanged;
        }
    }
}
