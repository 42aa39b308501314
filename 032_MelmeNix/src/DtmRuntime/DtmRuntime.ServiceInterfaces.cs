/*
 * Declares the contracts for catalog building, the versioned container manager, DTM lifetime
 * tracking, and the runtime project and topology. A catalog builder reports through events while
 * BuildCatalog advances a counter the caller owns. Containers report start and release to an
 * IDtmLifeTimeCallback, and IDtmLifeTimeManager starts and looks up containers by system tag. The
 * runtime project exposes the DTM list, topology, container manager and lifetime controller
 * together.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Trace;
using Fdt.Dtm;

namespace MelmeNix.DtmRuntime
{
    public interface ICatalogBuilder : IDisposable
    {
        event DTMCatalogFoundDtmLoadedEventHandler FoundDtmLoaded;
        event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;
        event DTMCatalogFoundDtmEventHandler FoundDtm;
        event EventHandler<BuildProgressEventArgs> BuildProgress;
        event DTMErrorEventHandler DtmError;
        Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows { get; }
        List<global::MelmeNix.Runtime.FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes { get; }
        List<String> Errors { get; }
        int InstalledDtmCount { get; }
        bool IsCancelled { get; }
        /// <summary>
        /// index is passed by ref, so the method can advance the caller's own counter and one index
        /// can continue across several calls, measured against totalDtmCount.
        /// </summary>
        void BuildCatalog(ref int index, int totalDtmCount, DTMCatalogDataset catalogDataset);
        /// <summary>
        /// Cancel has a matching IsCancelled property, so callers can check afterwards whether a
        /// build was cancelled.
        /// </summary>
        void Cancel();
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmContainerManager : IDtmContainerManagerBase, IDtmContainerManagerFdt1Extra
    {
        /// <summary>
        /// Exposes the FDT 1, 2 and 3 managers as separate base interfaces, while the combined
        /// interface itself also implements the base and the FDT 1 extra members.
        /// </summary>
        IDtmContainerManagerBase Fdt1 { get; }
        IDtmContainerManagerBase Fdt2 { get; }
        IDtmContainerManagerBase Fdt3 { get; }
        IReadOnlyCollection<CommChannelInfo> GetDtmChannelInfos(Guid dtmSystemTag);
    }

    public delegate void ActiveStateChangedEvent(object sender, ActiveStateChangedArguments args);

    public interface IChildProcessManager
    {
        void RegisterChildProcess(System.Diagnostics.Process process);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmInteropFactory
    {
        int SourceFdtVersion { get; }
        void Initialize(IBaseAspects baseAspects);
        /// <summary>
        /// errorMessage is an out parameter, so every return path of an implementation must assign
        /// it, including when the replacement is valid.
        /// </summary>
        bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmLifeTime
    {
        Guid SystemTag { get; }
        bool IsActive { get; }
        bool IsRunning { get; }
        bool HasActiveParent { get; }
        bool HasActiveChild { get; }
        /// <summary>
        /// The time is in UTC, so comparisons should use DateTime.UtcNow rather than local time.
        /// </summary>
        DateTime LastAccessUtcTime { get; }

        event ActiveStateChangedEvent ActiveStateChanged;
        bool Release();
    }

    public interface IDtmLifeTimeCallback
    {
        /// <summary>
        /// The container uses this callback to query another DTM's activity by system tag and to
        /// report its own start and release; OnContainerReleasing returns a bool and comes before
        /// the release result reported through OnContainerReleased.
        /// </summary>
        bool IsDtmActive(Guid systemTag);
        void OnContainerStarted(IDtmContainer container, bool succeed);
        bool OnContainerReleasing(IDtmContainer container);
        void OnContainerReleased(IDtmContainer container, bool succeed);
    }

    public delegate void MemoryOptimizationSettingChangedEvent(object sender, bool enabled);

    public interface IDtmLifeTimeController
    {
        /// <summary>
        /// Handlers receive the sender and the new enabled state as a bool.
        /// </summary>
        event MemoryOptimizationSettingChangedEvent MemoryOptimizationSettingChanged;

        bool IsMemoryOptimizationExternallyEnabled { get; set; }
        bool CouldCollectUnusedDtms { get; }

        void InternalEnableMemoryOptimization();
        void InternalDisableMemoryOptimization();
    }

    public interface IDtmLifeTimeManager
    {
        bool HasRunningDtm { get; }
        /// <summary>
        /// Starting, running and releasing DTMs are counted separately, besides the HasRunningDtm
        /// flag.
        /// </summary>
        int StartingDtmCount { get; }
        int RunningDtmCount { get; }
        int ReleasingDtmCount { get; }
        IDtmProxyEvents DtmEvents { get; }

        DtmContainerHolder StartDtm(StartDtmContainerArgs args);
        DtmContainerHolder TryGetDtm(Guid systemTag);
        bool IsDtmActive(Guid systemTag);
        System.Collections.ObjectModel.ReadOnlyCollection<IDtmContainer> CloneDtmContainerList();
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeProject : IBaseAspects, ILoggingAspectProvider, IFrameProject
    {
        IDtmRuntimeDtmList RuntimeDtmList { get; }
        IDtmRuntimeTopology RuntimeTopology { get; }
        IDtmContainerManager DtmContainerManager { get; }
        IDtmLifeTimeController DtmLifeTimeController { get; }
        MelmeNix.DtmRuntime.Data.IProjectData ProjectData { get; }
        string InstanceId { get; }

        // FDT
        ICatalogProxy GetCatalogProxy();
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeTopology : ILoggingAspectProvider, ITopology
    {
        IDtmRuntimeDtmNode AddPreliminaryDtmNode(string dtmId);
        IDtmRuntimeTopologyNode FindNode(Guid dtmSystemTag);
        IDtmRuntimeTopologyNode FindNode(string dtmId);
        IDtmRuntimeTopologyNode FindNodeWithPreliminary(string dtmId);
        IDisposable HideDtmTemporarily(Guid dtmSystemTag);
        /// <summary>
        /// predicate defaults to null, so callers that need no filtering can pass only the node
        /// ids.
        /// </summary>
        ITopologyNodeCollection CreateCollectionByNodeIds(IEnumerable<string> nodeIds, Predicate<IDtmRuntimeTopologyNode> predicate = null);
        void InitializeActiveProtocolsOfDtmContainer(IDtmContainer dtmContainer);
        /// <summary>
        /// parentNodeId is passed by ref, so the method reads the caller's value and can overwrite
        /// it besides returning the channel id.
        /// </summary>
        string GetParentCommChannelId(string nodeId, ref string parentNodeId);
        ICommChannelContainer GetCommunicationChannel(IDtmRuntimeTopologyNode parentNode, string childDtmId, string channelId);
        IReadOnlyCollection<BusProtocol> GetMatchingProtocolsWithParentChannel(ITypeInfoProvider childDeviceType, string parentNodeId, string parentChannelId);
        IReadOnlyCollection<BusProtocol> GetMatchingProtocols(Guid systemTagA, Guid systemTagB);
    }
}
