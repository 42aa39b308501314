/*
 * Presents a DtmProxy as the full IDtm surface. Lifecycle calls (Init, InitData and LoadData,
 * configuration, Run, communication and release), the settable properties and four events all pass
 * straight to Proxy. Each property that yields another DTM interface reads the proxy's value and,
 * when it is not null, casts it to the concrete proxy type. It then wraps that value in the
 * matching lifetime wrapper, so the caller receives a wrapper rather than the bare proxy object.
 * GetDtmRoleAccess applies the same rule to a method result. Values such as FdtVersion, ActiveType
 * or TraceLevel are returned exactly as the proxy gives them.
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

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out an object's IDtm in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DtmLifetimeWrapper : LifetimeWrapperBase<DtmProxy>, IDtm
    {
        /// <summary>
        /// Stores the proxy through the base class; every member below reads it back via Proxy.
        /// </summary>
        internal DtmLifetimeWrapper(DtmProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// All four events forward add and remove to the proxy, so handlers live on the proxy and
        /// must be removed with the same delegate that was added.
        /// </summary>
        public event ActiveTypeChangedEventHandler ActiveTypeChanged
        {
            add
            {
                Proxy.ActiveTypeChanged += value;
            }
            remove
            {
                Proxy.ActiveTypeChanged -= value;
            }
        }

        public event OnlineStateChangedEventHandler OnlineStateChanged
        {
            add
            {
                Proxy.OnlineStateChanged += value;
            }
            remove
            {
                Proxy.OnlineStateChanged -= value;
            }
        }

        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished
        {
            add
            {
                Proxy.DeviceTypeCheckFinished += value;
            }
            remove
            {
                Proxy.DeviceTypeCheckFinished -= value;
            }
        }

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged
        {
            add
            {
                Proxy.CommunicationInProgressChanged += value;
            }
            remove
            {
                Proxy.CommunicationInProgressChanged -= value;
            }
        }

        public IDtmInformation DtmInformation
        {
            get
            {
                var value = Proxy.DtmInformation;
                // This pattern is shared by every interface-valued property below. Null stays
                // null. Any other value is cast to the concrete proxy type, and an object of
                // another type makes the cast throw InvalidCastException. A fresh wrapper is made
                // on each read, so comparing two reads by reference gives false.
                return value == null ? null : new DtmInformationLifetimeWrapper((DtmInformationProxy)value);
            }
        }

        public IDtmUiMessaging DtmUiMessaging
        {
            get
            {
                var value = Proxy.DtmUiMessaging;
                return value == null ? null : new DtmUiMessagingLifetimeWrapper((DtmUiMessagingProxy)value);
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                var value = Proxy.HardwareInformation;
                return value == null ? null : new HardwareInformationLifetimeWrapper((HardwareInformationProxy)value);
            }
        }

        public IOnlineOperation OnlineOperations
        {
            get
            {
                var value = Proxy.OnlineOperations;
                return value == null ? null : new OnlineOperationLifetimeWrapper((OnlineOperationProxy)value);
            }
        }

        public IChannels Channels
        {
            get
            {
                var value = Proxy.Channels;
                return value == null ? null : new ChannelsLifetimeWrapper((ChannelsProxy)value);
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                var value = Proxy.DeviceData;
                // This builds the same wrapper type that DtmProxyLifetimeWrapper and both
                // role-access wrappers return for DeviceData, so device data reaches callers the
                // same way on each path.
                return value == null ? null : new DeviceDataLifetimeWrapper((DeviceDataProxy)value);
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                var value = Proxy.InstanceData;
                return value == null ? null : new InstanceDataLifetimeWrapper((InstanceDataProxy)value);
            }
        }

        public IFunction Functions
        {
            get
            {
                var value = Proxy.Functions;
                return value == null ? null : new FunctionLifetimeWrapper((FunctionProxy)value);
            }
        }

        public ICommandFunction CommandFunction
        {
            get
            {
                var value = Proxy.CommandFunction;
                return value == null ? null : new CommandFunctionLifetimeWrapper((CommandFunctionProxy)value);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                var value = Proxy.NetworkData;
                return value == null ? null : new NetworkDataLifetimeWrapper((NetworkDataProxy)value);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                var value = Proxy.ProcessData;
                return value == null ? null : new ProcessDataLifetimeWrapper((ProcessDataProxy)value);
            }
        }

        public IProcessImage ProcessImage
        {
            get
            {
                var value = Proxy.ProcessImage;
                return value == null ? null : new ProcessImageLifetimeWrapper((ProcessImageProxy)value);
            }
        }

        public IChildDtmEvents ChildDtmEvents
        {
            get
            {
                var value = Proxy.ChildDtmEvents;
                return value == null ? null : new ChildDtmEventsLifetimeWrapper((ChildDtmEventsProxy)value);
            }
        }

        public IComparison Comparison
        {
            get
            {
                var value = Proxy.Comparison;
                return value == null ? null : new ComparisonLifetimeWrapper((ComparisonProxy)value);
            }
        }

        public IReporting Reporting
        {
            get
            {
                var value = Proxy.Reporting;
                return value == null ? null : new ReportingLifetimeWrapper((ReportingProxy)value);
            }
        }

        public INetworkInfoValidation NetworkInfoValidation
        {
            get
            {
                var value = Proxy.NetworkInfoValidation;
                return value == null ? null : new NetworkInfoValidationLifetimeWrapper((NetworkInfoValidationProxy)value);
            }
        }

        public IPorts Ports
        {
            get
            {
                var value = Proxy.Ports;
                return value == null ? null : new PortsLifetimeWrapper((PortsProxy)value);
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                var value = Proxy.DtmMessaging;
                return value == null ? null : new DtmMessagingLifetimeWrapper((DtmMessagingProxy)value);
            }
        }

        public IInstanceCustomConfiguration InstanceCustomConfiguration
        {
            get
            {
                var value = Proxy.InstanceCustomConfiguration;
                return value == null ? null : new InstanceCustomConfigurationLifetimeWrapper((InstanceCustomConfigurationProxy)value);
            }
        }

        public IDeviceCustomConfiguration DeviceCustomConfiguration
        {
            get
            {
                var value = Proxy.DeviceCustomConfiguration;
                return value == null ? null : new DeviceCustomConfigurationLifetimeWrapper((DeviceCustomConfigurationProxy)value);
            }
        }

        /// <summary>
        /// Returned as the proxy gives it, with no wrapping; FdtVersion, DtmSystemTag and
        /// ActiveType have no setter here.
        /// </summary>
        public Version FdtVersion
        {
            get
            {
                return Proxy.FdtVersion;
            }
        }

        public Guid DtmSystemTag
        {
            get
            {
                return Proxy.DtmSystemTag;
            }
        }

        /// <summary>
        /// Get and set both go to the proxy with no copy kept in the wrapper.
        /// </summary>
        public string DtmSystemGuiLabel
        {
            get
            {
                return Proxy.DtmSystemGuiLabel;
            }
            set
            {
                Proxy.DtmSystemGuiLabel = value;
            }
        }

        public TypeInfo ActiveType
        {
            get
            {
                return Proxy.ActiveType;
            }
        }

        /// <summary>
        /// Written to the proxy as soon as it is set, and read back from the proxy each time.
        /// </summary>
        public TraceEventType TraceLevel
        {
            get
            {
                return Proxy.TraceLevel;
            }
            set
            {
                Proxy.TraceLevel = value;
            }
        }

        /// <summary>
        /// The frame and user info are handed to the proxy as given; unlike the interface-valued
        /// properties, no argument is wrapped on the way in.
        /// </summary>
        public void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, IFrame frame)
        {
            Proxy.Init(dtmRootPath, dtmInitData, dtmSystemTag, userInfo, frame);
        }

        public void InitData(Guid typeId, IDataset dataset)
        {
            Proxy.InitData(typeId, dataset);
        }

        /// <summary>
        /// C# overload resolution picks between the two LoadData forms. An IDataset first selects
        /// this three-argument form, while a Guid first selects the (Guid, IDataset) form below.
        /// Both forward their arguments unchanged.
        /// </summary>
        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            Proxy.LoadData(dataset, isCloned, newChildTopology);
        }

        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            Proxy.LoadData(newTypeId, dataset);
        }

        /// <summary>
        /// The configuration, stop-communication and release pairs all return and accept the
        /// proxy's own IAsyncResult; pass the object from each Begin to its matching End.
        /// </summary>
        public IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginConfiguration(progress, callback, asyncState);
        }

        public void EndConfiguration(IAsyncResult asyncResult)
        {
            Proxy.EndConfiguration(asyncResult);
        }

        /// <summary>
        /// Nothing here catches exceptions, so any exception from the proxy call reaches the
        /// caller.
        /// </summary>
        public void Run()
        {
            Proxy.Run();
        }

        /// <summary>
        /// The parent channel is an ICommunicationChannelProxy passed through without a lifetime
        /// wrapper, together with the connect mode.
        /// </summary>
        public void EnableCommunication(ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode)
        {
            Proxy.EnableCommunication(parentCommunicationChannel, onlineConnectMode);
        }

        public void DisableCommunication()
        {
            Proxy.DisableCommunication();
        }

        public IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginStopCommunication(progress, callback, asyncState);
        }

        public void EndStopCommunication(IAsyncResult asyncResult)
        {
            Proxy.EndStopCommunication(asyncResult);
        }

        /// <summary>
        /// The deleteInstance flag is forwarded untouched; its effect is decided by the proxy.
        /// </summary>
        public IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginRelease(deleteInstance, progress, callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            Proxy.EndRelease(asyncResult);
        }

        public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
        {
            var result = Proxy.GetDtmRoleAccess(roleId);
            // Applies the property rule per call. A null result returns null. A non-null result
            // that is not a DtmRoleAccessProxy throws InvalidCastException. Every other call gets
            // its own new DtmRoleAccessLifetimeWrapper.
            return result == null ? null : new DtmRoleAccessLifetimeWrapper((DtmRoleAccessProxy)result);
        }
    }
}
