using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.Tests.TestRuntime
{
    /// <summary>A DTM of the test runtime in the project's DTM list.</summary>
    internal sealed class TestListItem : DtmListItemBase, IDtmRuntimeListItem
    {
        private readonly ITypeInfoProvider newTypeInfo;

        public TestListItem(IBaseAspects aspects, IDtmRuntimeDtmList dtmList, IDtmData dtmData, ITypeInfoProvider typeInfo)
            : base(aspects, dtmList, dtmData, typeInfo)
        {
            newTypeInfo = typeInfo;
        }

        public DTMStateEnum DTMState => DTMStateEnum.up;

        public Icon DeviceIcon => null;

        /// <summary>A new DTM: its data gets a tag made from the type's name and the protocols it needs.</summary>
        public void StartNewDtm()
        {
            DtmData.XmlParameterTag = newTypeInfo.Name + " " + DTMID.Substring(1, 8);
            DtmData.ActiveProtocols = newTypeInfo.RequiredProtocols;
            SaveEngineeringData();
        }

        public DtmNode ExportDtm(bool withDtmData, ExportBehavior behavior)
        {
            throw new NotSupportedException("The test runtime does not export DTMs.");
        }

        public void ImportDtm(ImportOverallArguments overallArguments, DtmNode dtmNode, Dictionary<Fdt.Frame.TopologyNode, Fdt.Frame.TopologyNode> childIdMapping)
        {
            throw new NotSupportedException("The test runtime does not import DTMs.");
        }

        public void ReplaceByNewDeviceType(ITypeInfoProvider typeInfo)
        {
            DtmData.UpdateActiveDeviceTypeInfo(typeInfo);
        }

        public void OnChildDtmEvent(ChildDtmEventArguments eventArguments)
        {
        }

        /// <summary>A proxy that tells the DTM's identity and channels (the DTM itself does not run).</summary>
        public override IDTMProxy OpenDTM()
        {
            var manager = IocContainer.Resolve<IDtmContainerManager>(true);
            return new TestDtmProxy(manager.LoadDtm(SystemTag));
        }

        public ICustomBusAddress GetCustomBusAddress(Guid protocolId)
        {
            return null;
        }

        protected override void OnDtmDataRecordChanged(object sender, UserInformation userInfo, string changedData, string changeInfo)
        {
        }

        protected override void OnDtmDataDataChanged(object sender, string parameter)
        {
        }
    }

    /// <summary>The test runtime's DTM containers: made on demand, one per DTM, kept while the project is open.</summary>
    internal sealed class TestContainerManager : BaseAspectsCore, IDtmContainerManagerBase
    {
        private readonly IDtmRuntimeProject project;
        private readonly Dictionary<Guid, TestContainer> containers = new Dictionary<Guid, TestContainer>();

        public TestContainerManager(IBaseAspects aspects, IDtmRuntimeProject project)
            : base(aspects)
        {
            this.project = project;
        }

        public event ProgressEventHandler Progress;

        public bool HasRunningDtm => false;

        public int DtmContainerCount => containers.Count;

        public DtmContainerHolder LoadDtm(Guid dtmSystemTag)
        {
            return new DtmContainerHolder(GetContainer(dtmSystemTag), this);
        }

        public DtmContainerHolder TryGetDtmContainer(Guid dtmSystemTag)
        {
            lock (containers)
            {
                return containers.TryGetValue(dtmSystemTag, out TestContainer container) ? new DtmContainerHolder(container, this) : null;
            }
        }

        public DtmContainerHolder LoadDtmForGettingParent(Guid dtmSystemTag)
        {
            return LoadDtm(dtmSystemTag);
        }

        public void SetDtmOnline(Guid dtmSystemTag, ICommChannelContainer commContainer, Fdt.Dtm.ConnectMode connectMode, Fdt.Dtm.DeviceTypeCheckMode deviceTypeCheckMode)
        {
            throw new NotSupportedException("Test DTMs do not go online.");
        }

        public void SetDtmOffline(Guid dtmSystemTag, bool force)
        {
        }

        public bool IsDtmBusy(Guid dtmSystemTag)
        {
            return TestContainer.BusyDtms.Contains(dtmSystemTag);
        }

        public void SetSystemGuiLabel(Guid dtmSystemTag)
        {
        }

        public void ChangeCulture(CultureInfo culture)
        {
        }

        public void CloseAllOpenUserInterfacesOfAllDtms(bool forced)
        {
        }

        public void DisposeAllDtms(bool forced)
        {
            lock (containers)
            {
                containers.Clear();
            }
        }

        public void DisposeUnusedDtms(bool disposeAllUnusedDtms, IReadOnlyList<string> dtmsToExclude = null)
        {
        }

        public void DisposeDtm(Guid dtmSystemTag, bool forced, bool callPrepareToRelease)
        {
            lock (containers)
            {
                containers.Remove(dtmSystemTag);
            }
        }

        public void DisposeRequest(bool forced)
        {
            DisposeAllDtms(forced);
        }

        private TestContainer GetContainer(Guid dtmSystemTag)
        {
            lock (containers)
            {
                if (!containers.TryGetValue(dtmSystemTag, out TestContainer container))
                {
                    var item = (IDtmRuntimeListItem)project.DTMs[GuidConverter.GuidToString(dtmSystemTag)];
                    container = new TestContainer(this, item, project);
                    containers.Add(dtmSystemTag, container);
                }

                return container;
            }
        }
    }

    /// <summary>A DTM container of the test runtime: its channel keeps the children's system tags.</summary>
    internal sealed class TestContainer : BaseAspectsCore, IDtmContainer
    {
        /// <summary>DTMs the tests mark as busy (their removal is refused).</summary>
        public static readonly HashSet<Guid> BusyDtms = new HashSet<Guid>();

        private readonly IDtmRuntimeListItem item;
        private readonly TestChannel channel;

        public TestContainer(IBaseAspects aspects, IDtmRuntimeListItem item, IFrameProject project)
            : base(aspects)
        {
            this.item = item;
            object syncRoot = new object();
            ClientReferences = new Referencer(syncRoot);
            TaskReferences = new Referencer(syncRoot);
            DtmReferences = new Referencer(syncRoot);
            var type = ((TestTypeInfoProvider)item.DTMTypeInfo).Type;
            if (type.ChannelCapacity > 0)
            {
                channel = new TestChannel(this, type, project);
            }
        }

        public event ActiveStateChangedEvent ActiveStateChanged;

        public string DtmId => item.DTMID;

        public string SystemGuiLabel => item.TAG;

        public ITypeInfoProvider DtmDeviceTypeInfo => item.DTMTypeInfo;

        public IDtmData DtmData => item.DtmData;

        public IReadOnlyCollection<CommChannelInfo> CommChannelInfos => channel == null
            ? new CommChannelInfo[0]
            : new[] { new CommChannelInfo(TestDeviceTypes.ChannelId, "Channel 1", DtmDeviceTypeInfo.SupportedProtocols) };

        public Referencer ClientReferences { get; }

        public Referencer TaskReferences { get; }

        public Referencer DtmReferences { get; }

        public IDtmProxyEvents Events { get; } = new DTMProxyEvents();

        public bool IsBusy => BusyDtms.Contains(SystemTag);

        public IReadOnlyCollection<BusProtocol> ActiveProtocols
        {
            get { return item.DtmData.ActiveProtocols; }
            set { item.DtmData.ActiveProtocols = value; }
        }

        public Guid SystemTag => item.SystemTag;

        public bool IsActive => false;

        public bool IsRunning => false;

        public bool HasActiveParent => false;

        public bool HasActiveChild => false;

        public DateTime LastAccessUtcTime => ClientReferences.LastAccessUtcTime;

        public TestChannel GetChannel(string channelId)
        {
            if (channel == null || channelId != TestDeviceTypes.ChannelId)
            {
                throw new ArgumentException("The DTM has no channel " + channelId + ".", nameof(channelId));
            }

            return channel;
        }

        public bool InitializeActiveProtocols()
        {
            return true;
        }

        public void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> activeProtocols)
        {
            ActiveProtocols = activeProtocols.ToList();
        }

        public bool Release()
        {
            return true;
        }

        public void OnDtmProgressOperationStarted()
        {
        }

        public void OnDtmProgressOperationStopped()
        {
        }

        public void InitializeBusAddressAfterLoad()
        {
        }

        public void SetActiveBusAddressInstance(string parentNodeId, string parentChannelId)
        {
        }

        public void StartDtm()
        {
        }

        public bool WaitForStarted(bool isGettingParentForChild = false)
        {
            return true;
        }

        public bool WaitForReleased()
        {
            return true;
        }

        public void SetSystemGuiLabel()
        {
        }

        public void OnDtmUiOpened(string invokeId)
        {
        }

        public void SetDtmBusyState(bool busy)
        {
            if (busy)
            {
                BusyDtms.Add(SystemTag);
            }
            else
            {
                BusyDtms.Remove(SystemTag);
            }
        }

        public void UploadParameters()
        {
        }

        public void DownloadParameters()
        {
        }

        public bool CancelOperation()
        {
            return true;
        }

        public void OnChildDtmEvent(ChildDtmEventArguments eventArguments)
        {
        }

        public void DisposeRequest(bool forced)
        {
        }

        public void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            LogEvent(eventType, message, parameters);
        }
    }

    /// <summary>
    /// The channel of a test DTM: it accepts children up to the device type's capacity, and its log tells the
    /// tests what the topology asked.
    /// </summary>
    internal sealed class TestChannel : ICommChannelContainer
    {
        private readonly TestContainer owner;
        private readonly TestDeviceType type;
        private readonly IFrameProject project;
        private readonly List<Guid> children = new List<Guid>();

        public TestChannel(TestContainer owner, TestDeviceType type, IFrameProject project)
        {
            this.owner = owner;
            this.type = type;
            this.project = project;
        }

        public event CommChannelContainerDisposed Disposed;

        public static List<string> Log { get; } = new List<string>();

        public string DtmId => owner.DtmId;

        public string DtmSystemGuiLabel => owner.SystemGuiLabel;

        public bool HasSupportedProtocol => type.Supported.Length > 0;

        public IReadOnlyCollection<BusProtocol> SupportedProtocols => type.Supported;

        public IReadOnlyList<Guid> Children => children;

        /// <summary>A child fits while the channel has room (the DTMs the topology has in it, without this one).</summary>
        public bool ValidateAddChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            bool fits = ChildrenInTopology().Count(tag => tag != dtmSystemTag) < type.ChannelCapacity;
            Log.Add("validate add " + dtmSystemTag + " to " + DtmId + ": " + fits);
            return fits;
        }

        public bool ValidateRemoveChild(Guid dtmSystemTag)
        {
            return true;
        }

        public bool ValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            return true;
        }

        public void OnChildAdded(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            int index = dtmSystemTagOfPredecessor == Guid.Empty ? 0 : children.IndexOf(dtmSystemTagOfPredecessor) + 1;
            children.Insert(Math.Max(0, Math.Min(index, children.Count)), dtmSystemTag);
            Log.Add("added " + dtmSystemTag + " to " + DtmId);
        }

        public void OnChildRemoved(Guid dtmSystemTag)
        {
            children.Remove(dtmSystemTag);
            Log.Add("removed " + dtmSystemTag + " from " + DtmId);
        }

        public void OnChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            children.Remove(dtmSystemTag);
            OnChildAdded(dtmSystemTag, dtmSystemTagOfPredecessor);
        }

        private IEnumerable<Guid> ChildrenInTopology()
        {
            var nodes = project.Topology.AllNodes;
            if (!nodes.Contains(owner.DtmId))
            {
                return children;
            }

            var inChannel = nodes[owner.DtmId].GetChildrenInChannel(TestDeviceTypes.ChannelId);
            return inChannel == null ? Enumerable.Empty<Guid>() : inChannel.Select(node => node.SystemTag).ToList();
        }

        /// <summary>The channel lives as long as its DTM's container: disposing a use of it keeps it.</summary>
        public void Dispose()
        {
        }
    }
}
