/*
 * Exposes a whole DTM across an application domain boundary. It provides facet remoteables for
 * information, UI messaging, hardware information, online operations, channels, data, functions,
 * process image, child DTM events, comparison, reporting, validation, ports, messaging and custom
 * configuration. It also carries identity, version and trace settings. Lifecycle calls include
 * Init with a frame remoteable, InitData or LoadData with a dataset remoteable, and Begin/End
 * pairs for configuration, stopping communication and release. Event sinks registered here receive
 * IDtmEventSink notifications.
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

namespace AppDomainExtension
{
    /// <summary>
    /// What the marshaller of an object's IDtm offers across the application domain boundary.
    /// </summary>
    internal interface IDtmRemoteable
    {
        void Disconnect();

        IDtmInformationRemoteable DtmInformation { get; }

        IDtmUiMessagingRemoteable DtmUiMessaging { get; }

        IHardwareInformationRemoteable HardwareInformation { get; }

        IOnlineOperationRemoteable OnlineOperations { get; }

        IChannelsRemoteable Channels { get; }

        IDeviceDataRemoteable DeviceData { get; }

        IInstanceDataRemoteable InstanceData { get; }

        IFunctionRemoteable Functions { get; }

        ICommandFunctionRemoteable CommandFunction { get; }

        INetworkDataRemoteable NetworkData { get; }

        IProcessDataRemoteable ProcessData { get; }

        IProcessImageRemoteable ProcessImage { get; }

        IChildDtmEventsRemoteable ChildDtmEvents { get; }

        IComparisonRemoteable Comparison { get; }

        IReportingRemoteable Reporting { get; }

        INetworkInfoValidationRemoteable NetworkInfoValidation { get; }

        IPortsRemoteable Ports { get; }

        IDtmMessagingRemoteable DtmMessaging { get; }

        IInstanceCustomConfigurationRemoteable InstanceCustomConfiguration { get; }

        IDeviceCustomConfigurationRemoteable DeviceCustomConfiguration { get; }

        Version FdtVersion { get; }

        Guid DtmSystemTag { get; }

        /// <summary>
        /// Settable here, unlike on IDtmProxyRemoteable.
        /// </summary>
        string DtmSystemGuiLabel { get; set; }

        ParameterCarrier<TypeInfo> ActiveType { get; }

        /// <summary>
        /// Uses TraceEventType and can be both read and written from the other domain.
        /// </summary>
        TraceEventType TraceLevel { get; set; }

        /// <summary>
        /// The frame crosses as an IFrameRemoteable, and the user info is wrapped in a
        /// ParameterCarrier.
        /// </summary>
        void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, ParameterCarrier<UserInfo> userInfo, IFrameRemoteable frame);

        void InitData(Guid typeId, IDatasetRemoteable dataset);

        /// <summary>
        /// The two LoadData overloads differ. This one takes an isCloned flag and the new child
        /// topology as ChangedTopologyNodes entries, while the other takes a new type id.
        /// </summary>
        void LoadData(IDatasetRemoteable dataset, bool isCloned, ParameterCarrier<FdtList<ChangedTopologyNodes>> newChildTopology);

        void LoadData(Guid newTypeId, IDatasetRemoteable dataset);

        CalleAsyncResultCarrier BeginConfiguration(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback);

        void EndConfiguration(CalleAsyncResultCarrier asyncResult);

        void Run();

        /// <summary>
        /// The parent's communication channel crosses as an ICommunicationChannelProxyRemoteable,
        /// together with a ConnectMode.
        /// </summary>
        void EnableCommunication(ICommunicationChannelProxyRemoteable parentCommunicationChannel, ConnectMode onlineConnectMode);

        void DisableCommunication();

        /// <summary>
        /// Configuration, stopping communication and release all use Begin/End pairs with no Cancel
        /// call. The carrier from each Begin goes back to its own End.
        /// </summary>
        CalleAsyncResultCarrier BeginStopCommunication(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback);

        void EndStopCommunication(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// Whether the instance is deleted is chosen when the release starts, before EndRelease is
        /// called.
        /// </summary>
        CalleAsyncResultCarrier BeginRelease(bool deleteInstance, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback);

        void EndRelease(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// The role view has fewer facets: device, instance, network and process data, functions,
        /// command function, comparison and reporting.
        /// </summary>
        IDtmRoleAccessRemoteable GetDtmRoleAccess(Guid roleId);

        void AddEventSink(IDtmEventSink sink);

        void RemoveEventSink(IDtmEventSink sink);
    }
}
