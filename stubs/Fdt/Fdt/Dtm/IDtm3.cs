// Stand-in for the FDT 3 common components: the main interface of an FDT 3 DTM.
using System;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;
using Fdt.Frame.Storage;

namespace Fdt.Dtm
{
    public interface IDtm3
    {
        event ActiveTypeChangedEventHandler ActiveTypeChanged;
        event OnlineStateChangedEventHandler OnlineStateChanged;
        event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished;
        IDtmInformation DtmInformation { get; }
        IDtmUiMessaging DtmUiMessaging { get; }
        IHardwareInformation HardwareInformation { get; }
        IOnlineOperation OnlineOperations { get; }
        IChannels Channels { get; }
        IDeviceData DeviceData { get; }
        IInstanceData InstanceData { get; }
        IFunction Functions { get; }
        ICommandFunction CommandFunction { get; }
        INetworkData NetworkData { get; }
        IProcessData ProcessData { get; }
        IProcessImage ProcessImage { get; }
        IChildDtmEvents ChildDtmEvents { get; }
        IComparison Comparison { get; }
        IReporting Reporting { get; }
        INetworkInfoValidation NetworkInfoValidation { get; }
        IPorts Ports { get; }
        IDtmMessaging DtmMessaging { get; }
        IInstanceCustomConfiguration InstanceCustomConfiguration { get; }
        IDeviceCustomConfiguration DeviceCustomConfiguration { get; }
        IDtmUiManagement DtmUiManagement { get; }
        Version FdtVersion { get; }
        Guid DtmSystemTag { get; }
        string DtmSystemGuiLabel { get; set; }
        TraceEventType TraceLevel { get; set; }
        void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, IFrame frame);
        void InitData(Guid typeId, IDataset dataset);
        void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology);
        void LoadData(Guid newTypeId, IDataset dataset);
        IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState);
        void EndConfiguration(IAsyncResult asyncResult);
        void Run();
        void EnableCommunication2(ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode, DeviceTypeCheckMode deviceTypeCheckMode);
        void DisableCommunication();
        IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState);
        void EndStopCommunication(IAsyncResult asyncResult);
        IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void EndRelease(IAsyncResult asyncResult);
        IDtmRoleAccess GetDtmRoleAccess(Guid roleId);
    }
}
