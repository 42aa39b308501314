/*
 * Stands in locally for a remote DTM object. Every IDtm property, method and Begin/End pair is
 * forwarded by its member name as a string, through the invocation helpers inherited from
 * RootRemoteProxy, and each result is typed by the helper's generic argument. Events run the other
 * way. Local subscribers are held in four delegate fields, and remote notifications reach them
 * through RaiseEvent, which picks a field by event name. Subscribing calls CheckKeepAlive,
 * unsubscribing the last handler of an event calls CheckAllowCollection, and EventsIsRegisted
 * reports whether any of the four fields still holds a handler.
 */
using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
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
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Implements IDtm explicitly, so its members can be reached only through an IDtm reference,
    /// not through the proxy type itself.
    /// </summary>
    class DtmRemoteProxy : RootRemoteProxy, IDtm
    {
        #region Variables

        /// <summary>
        /// Local subscriber lists, one per event. Each field is null while it has no handlers, and
        /// that null is what the remove accessors and EventsIsRegisted test.
        /// </summary>
        private ActiveTypeChangedEventHandler _activeTypeChanged;
        private OnlineStateChangedEventHandler _onlineStateChanged;
        private DeviceTypeCheckFinishedEventHandler _deviceTypeCheckFinished;
        private CommunicationInProgressChangedEventHandler _communicationInProgressChanged;
        /// <summary>
        /// One lock is shared by all four add/remove accessors. A delegate change and the
        /// base-class check that follows it therefore run as one step relative to any other
        /// subscription change on this proxy.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        #endregion

        #region constructor

        public DtmRemoteProxy(Messages.ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, 
            managedObjectTable, 
            remoteInvocation)
        {
        }

        #endregion Constructor

        #region IDtm Members

        event ActiveTypeChangedEventHandler IDtm.ActiveTypeChanged
        {
            add
            {
                // Every added handler is followed by CheckKeepAlive, even when the event already
                // had handlers. The other three events repeat this pattern.
                lock (_eventHandlerLock)
                {
                    _activeTypeChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _activeTypeChanged -= value;

                    // CheckAllowCollection runs only when this event's field has become null, and
                    // it looks only at the event just changed. Removing a handler that was never
                    // added leaves the field unchanged, so removing from an already empty event
                    // still reaches CheckAllowCollection.
                    if (_activeTypeChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event OnlineStateChangedEventHandler IDtm.OnlineStateChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _onlineStateChanged += value;
                    CheckKeepAlive();
                }
            }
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

        event DeviceTypeCheckFinishedEventHandler IDtm.DeviceTypeCheckFinished
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _deviceTypeCheckFinished += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _deviceTypeCheckFinished -= value;

                    if (_deviceTypeCheckFinished == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event CommunicationInProgressChangedEventHandler IDtm.CommunicationInProgressChanged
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

        /// <summary>
        /// Each getter is a remote property read: the name string goes out and the result comes
        /// back as the generic type. Nothing in this class caches the value, so every access calls
        /// InvokePropertyGet again.
        /// </summary>
        IDtmInformation IDtm.DtmInformation
        {
            get { return InvokePropertyGet<IDtmInformation>("DtmInformation"); }
        }

        IDtmUiMessaging IDtm.DtmUiMessaging
        {
            get { return InvokePropertyGet<IDtmUiMessaging>("DtmUiMessaging"); }
        }

        IHardwareInformation IDtm.HardwareInformation
        {
            get { return InvokePropertyGet<IHardwareInformation>("HardwareInformation"); }
        }

        IOnlineOperation IDtm.OnlineOperations
        {
            get { return InvokePropertyGet<IOnlineOperation>("OnlineOperations"); }
        }

        IChannels IDtm.Channels
        {
            get { return InvokePropertyGet<IChannels>("Channels"); }
        }

        IDeviceData IDtm.DeviceData
        {
            get { return InvokePropertyGet<IDeviceData>("DeviceData"); }
        }

        IInstanceData IDtm.InstanceData
        {
            get { return InvokePropertyGet<IInstanceData>("InstanceData"); }
        }

        IFunction IDtm.Functions
        {
            get { return InvokePropertyGet<IFunction>("Functions"); }
        }

        ICommandFunction IDtm.CommandFunction
        {
            get { return InvokePropertyGet<ICommandFunction>("CommandFunction"); }
        }

        INetworkData IDtm.NetworkData
        {
            get { return InvokePropertyGet<INetworkData>("NetworkData"); }
        }

        IProcessData IDtm.ProcessData
        {
            get { return InvokePropertyGet<IProcessData>("ProcessData"); }
        }

        IProcessImage IDtm.ProcessImage
        {
            get { return InvokePropertyGet<IProcessImage>("ProcessImage"); }
        }

        IChildDtmEvents IDtm.ChildDtmEvents
        {
            get { return InvokePropertyGet<IChildDtmEvents>("ChildDtmEvents"); }
        }

        IComparison IDtm.Comparison
        {
            get { return InvokePropertyGet<IComparison>("Comparison"); }
        }

        IReporting IDtm.Reporting
        {
            get { return InvokePropertyGet<IReporting>("Reporting"); }
        }

        INetworkInfoValidation IDtm.NetworkInfoValidation
        {
            get { return InvokePropertyGet<INetworkInfoValidation>("NetworkInfoValidation"); }
        }

        IPorts IDtm.Ports
        {
            get { return InvokePropertyGet<IPorts>("Ports"); }
        }

        IDtmMessaging IDtm.DtmMessaging
        {
            get { return InvokePropertyGet<IDtmMessaging>("DtmMessaging"); }
        }

        IInstanceCustomConfiguration IDtm.InstanceCustomConfiguration
        {
            get { return InvokePropertyGet<IInstanceCustomConfiguration>("InstanceCustomConfiguration"); }
        }

        IDeviceCustomConfiguration IDtm.DeviceCustomConfiguration
        {
            get { return InvokePropertyGet<IDeviceCustomConfiguration>("DeviceCustomConfiguration"); }
        }

        /// <summary>
        /// Value types such as Version, Guid and TypeInfo come back through the same generic read
        /// as the interface-typed properties.
        /// </summary>
        Version IDtm.FdtVersion
        {
            get { return InvokePropertyGet<Version>("FdtVersion"); }
        }

        Guid IDtm.DtmSystemTag
        {
            get { return InvokePropertyGet<Guid>("DtmSystemTag"); }
        }

        /// <summary>
        /// Both directions go to the remote object. The setter sends the new value through
        /// InvokePropertySet under the same name the getter reads.
        /// </summary>
        string IDtm.DtmSystemGuiLabel
        {
            get { return InvokePropertyGet<string>("DtmSystemGuiLabel"); }
            set { InvokePropertySet("DtmSystemGuiLabel", value); }
        }

        TypeInfo IDtm.ActiveType
        {
            get { return InvokePropertyGet<TypeInfo>("ActiveType"); }
        }

        TraceEventType IDtm.TraceLevel
        {
            get { return InvokePropertyGet<TraceEventType>("TraceLevel"); }
            set { InvokePropertySet("TraceLevel", value); }
        }

        /// <summary>
        /// The five arguments, including the IFrame reference, are passed in interface order
        /// through the synchronous void helper.
        /// </summary>
        void IDtm.Init(string dtmRootPath,
            string dtmInitData,
            Guid dtmSystemTag,
            UserInfo userInfo,
            IFrame frame)
        {
            InvokeSynchroneousMethodVoid("Init", dtmRootPath, dtmInitData, dtmSystemTag, userInfo, frame);
        }

        void IDtm.InitData(Guid typeId, IDataset dataset)
        {
            InvokeSynchroneousMethodVoid("InitData", typeId, dataset);
        }

        /// <summary>
        /// Both LoadData overloads send the same name, so only the arguments tell them apart. This
        /// one sends three: the dataset, the clone flag and the new child topology. The next
        /// overload sends two: the type id and the dataset.
        /// </summary>
        void IDtm.LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            InvokeSynchroneousMethodVoid("LoadData", dataset, isCloned, newChildTopology);
        }

        void IDtm.LoadData(Guid newTypeId, IDataset dataset)
        {
            InvokeSynchroneousMethodVoid("LoadData", newTypeId, dataset);
        }

        /// <summary>
        /// The IAsyncResult returned here is the token the caller later hands to EndConfiguration.
        /// The progress and completion callbacks and the state object are passed along as ordinary
        /// arguments.
        /// </summary>
        IAsyncResult IDtm.BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginConfiguration", progress, callback, asyncState);
        }

        void IDtm.EndConfiguration(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndConfiguration", asyncResult);
        }

        void IDtm.Run()
        {
            InvokeSynchroneousMethodVoid("Run");
        }

        /// <summary>
        /// The parent channel proxy and the connect mode are passed through unchanged. Unlike
        /// stopping communication, enabling and disabling go through the synchronous helper.
        /// </summary>
        void IDtm.EnableCommunication(ICommunicationChannelProxy parentCommunicationChannel,
            ConnectMode onlineConnectMode)
        {
            InvokeSynchroneousMethodVoid("EnableCommunication", parentCommunicationChannel, onlineConnectMode);
        }

        void IDtm.DisableCommunication()
        {
            InvokeSynchroneousMethodVoid("DisableCommunication");
        }

        /// <summary>
        /// The IAsyncResult returned here is the one EndStopCommunication expects.
        /// </summary>
        IAsyncResult IDtm.BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginStopCommunication", progress, callback, asyncState);
        }

        void IDtm.EndStopCommunication(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndStopCommunication", asyncResult);
        }

        /// <summary>
        /// deleteInstance comes ahead of the progress, callback and state arguments, matching the
        /// interface order.
        /// </summary>
        IAsyncResult IDtm.BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginRelease", deleteInstance, progress, callback, asyncState);
        }

        void IDtm.EndRelease(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndRelease", asyncResult);
        }

        /// <summary>
        /// Returns the role-access object for the given role id, typed as IDtmRoleAccess through
        /// the first generic argument.
        /// </summary>
        IDtmRoleAccess IDtm.GetDtmRoleAccess(Guid roleId)
        {
            return InvokeSynchroneousMethod<IDtmRoleAccess, Guid>("GetDtmRoleAccess", roleId);
        }

        /// <summary>
        /// Dispatches a notification from the remote side to local subscribers. The event name
        /// selects one delegate field, and its current value is copied into a local before
        /// DoRaiseEvent receives it. An unknown name returns null without touching any handler.
        /// Example: "OnlineStateChanged" picks _onlineStateChanged; if nobody subscribed, that
        /// value is null and is still passed to DoRaiseEvent.
        /// </summary>
        internal override Messages.InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate multicastDelegate;
            switch (eventName)
            {
                case "ActiveTypeChanged":
                    multicastDelegate = _activeTypeChanged;
                    break;
                case "OnlineStateChanged":
                    multicastDelegate = _onlineStateChanged;
                    break;
                case "DeviceTypeCheckFinished":
                    multicastDelegate = _deviceTypeCheckFinished;
                    break;
                case "CommunicationInProgressChanged":
                    multicastDelegate = _communicationInProgressChanged;
                    break;
                default:
                    return null;
            }

            return DoRaiseEvent(multicastDelegate, parameters);

        }

        /// <summary>
        /// Returns true when at least one of the four events still has a subscriber. An event field
        /// not listed here would not count as registered.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return _activeTypeChanged != null || _onlineStateChanged != null
                   || _deviceTypeCheckFinished != null
                   || _communicationInProgressChanged != null;
        }

        #endregion
    }
}
