/*
 * Declares the contract of a running DTM container and the interfaces around it: the runtime DTM
 * list, topology nodes, list items, the kinds of child event, and the factories for frame- and
 * project-scoped objects. IDtmContainer combines data access, active protocols, lifetime state and
 * progress watching in a single interface, with separate reference holders for clients, tasks and
 * other DTMs. IDtmRuntimeFactory creates the frame-scope and project-scope factories. The
 * project-scope factory in turn creates container managers, list items, type info providers and
 * channel containers.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime
{
    public interface IDtmContainer : IBaseAspects, ILoggingAspectProvider, IDtmActiveProtocolsService, IDtmLifeTime, IDtmProgressOperationWatcher
    {
        // Fdt2.0, Fdt3.0
        // ReSharper disable once CommentTypo
        /// <summary>
        /// Gets the DtmID of the DTM type manager that was used to instantiate the DTM instance.
        /// </summary>
        string DtmId { get; }
        //Fdt1.2.2, Fdt2.0, Fdt3.0
        /// <summary>
        /// Gets the name of the DTM, which is displayed by the HOST-system.
        /// </summary>
        string SystemGuiLabel { get; }
        
        //Fdt3.0
        ITypeInfoProvider DtmDeviceTypeInfo { get; }
        /// <summary>
        /// DtmData is the same IDtmData type that a list item exposes.
        /// </summary>
        IDtmData DtmData { get; }
        IReadOnlyCollection<CommChannelInfo> CommChannelInfos { get; }

        /// <summary>
        /// Separate Referencer objects for clients, tasks and other DTMs, so each kind of reference
        /// is tracked on its own.
        /// </summary>
        Referencer ClientReferences { get; }
        Referencer TaskReferences { get; }
        Referencer DtmReferences { get; }

        IDtmProxyEvents Events { get; }

        bool IsBusy { get; }

        void InitializeBusAddressAfterLoad();
        void SetActiveBusAddressInstance(string parentNodeId, string parentChannelId);
        /// <summary>
        /// Starting and waiting are separate calls; both waits return a bool, and
        /// isGettingParentForChild defaults to false for ordinary starts.
        /// </summary>
        void StartDtm();
        bool WaitForStarted(bool isGettingParentForChild = false);
        bool WaitForReleased();
        void SetSystemGuiLabel();
        void OnDtmUiOpened(string invokeId);
        void SetDtmBusyState(bool busy);
        void UploadParameters();
        void DownloadParameters();
        bool CancelOperation();
        void OnChildDtmEvent(ChildDtmEventArguments eventArguments);
        void DisposeRequest(bool forced);
        /// <summary>
        /// params object[] lets callers pass format arguments after the message.
        /// </summary>
        void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters);
    }

    public interface IDtmProgressOperationWatcher
    {
        /// <summary>
        /// The started and stopped notifications form a pair around one progress operation.
        /// </summary>
        void OnDtmProgressOperationStarted();
        void OnDtmProgressOperationStopped();
    }
}

namespace MelmeNix.DtmRuntime.Data
{
    public static class ChangedDtmDataCategories
    {
        /// <summary>
        /// These are const, so their values are compiled into every assembly that uses them, and
        /// changing one requires rebuilding those callers.
        /// </summary>
        public const string DtmTagChangedEvent = "DTMTAG_Changed";
        public const string DtmParameterChangedEvent = "DtmParameter";
        public const string DtmChildParameterChangedEvent = "ChildDtmParameter";
        public const string CustomAttributes = "CustomAttributes";
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeCatalog
    {
        ICatalogBuilder CreateCatalogBuilder(IBaseAspects baseAspects);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeDtmList : IEnumerable<IDTMListItem>, ILoggingAspectProvider, IDTMList
    {
        IDtmRuntimeTopology Topology { get; }
        bool FrameHasGui { get; }
        /// <summary>
        /// The indexer takes a Guid system tag; Contains with the same key can be used to check for
        /// an entry first.
        /// </summary>
        IDtmRuntimeListItem this[Guid dtmSystemTag] { get; } 

        bool Contains(Guid dtmSystemTag);
        int GetFdtMajorVersion(Guid dtmSystemTag);
        ITypeInfoProvider GetTypeInfo(Guid dtmSystemTag);

        ICatalogProxy GetCatalogProxy();
        Icon GetDtmIcon(ITypeInfoProvider dtmDeviceTypeInfo);
        /// <summary>
        /// Both registration and unregistration take a container's IDtmProxyEvents, the type that
        /// IDtmContainer.Events returns.
        /// </summary>
        void RegisterForDtmContainerEvents(IDtmProxyEvents events);
        void UnregisterFromDtmContainerEvents(IDtmProxyEvents events);

        void DisposeUnusedDtms(IReadOnlyList<string> dtmsToExclude);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeDtmNode : IDtmRuntimeTopologyNode, IDTMTopologyNode
    {
        /// <summary>
        /// An overload of the base AddParent that also takes the parent channel id and a channel
        /// label.
        /// </summary>
        void AddParent(IDtmRuntimeTopologyNode parentNode, string parentChannelId, string channelLabel);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeTopologyNode : ITopologyNode
    {
        IDtmRuntimeTopology DtmTopology { get; }
        ITopologyNodeData TopologyNodeData { get; }
        ReadOnlyCollection<string> ChildNodeIDs { get; }
        ReadOnlyCollection<string> ParentNodeIDs { get; }

        /// <summary>
        /// AddChild places a child by predecessor node id, the same predecessor scheme that
        /// ICommChannelContainer uses with system tags.
        /// </summary>
        void AddChild(IDtmRuntimeTopologyNode childNode, string predecessorNodeId);
        void AddParent(IDtmRuntimeTopologyNode parentNode);
        void RemoveChild(IDtmRuntimeTopologyNode childNode);
        void RemoveParent(IDtmRuntimeTopologyNode parentNode);

        void FlushData();
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeListItem : ILoggingAspectProvider, IDTMListItem
    {
        IDtmData DtmData { get; }
        void StartNewDtm();
        void RemoveAndDisposeDtm(bool force);
        void SaveEngineeringData();
        void LoadEngineeringData();
        Fdt.Frame.ImportExport.DtmNode ExportDtm(bool withDtmData, MelmeNix.Runtime.ExportBehavior behavior);
        void ImportDtm(ImportOverallArguments overallArguments, Fdt.Frame.ImportExport.DtmNode dtmNode, Dictionary<Fdt.Frame.TopologyNode, Fdt.Frame.TopologyNode> childIdMapping);
        void ReplaceByNewDeviceType(ITypeInfoProvider typeInfo);
        // FDT 2.0
        void OnChildDtmEvent(ChildDtmEventArguments eventArguments);
    }

    /// <summary>
    /// Members without explicit values are numbered in declaration order: AddressInfoChanged is 0,
    /// GeneralChildDataChanged is 2, and ProcessDataInfoChanged is 6.
    /// </summary>
    public enum ChildDtmEventTypes
    {
        AddressInfoChanged,
        DeviceDataInfoChanged,
        GeneralChildDataChanged,
        InstanceDataInfoChanged,
        InstanceDataValueChanged,
        NetworkDataInfoChanged,
        /// <summary>
        /// ProcessDataChanged equals this member (6) and ParameterChanged equals
        /// GeneralChildDataChanged (2). Because each pair shares a value, a switch cannot list both
        /// names of a pair as cases, and ToString on such a value may return either name.
        /// </summary>
        ProcessDataInfoChanged,

        // The same values under the names the FDT 3 runtime uses.
        ProcessDataChanged = ProcessDataInfoChanged,

        // The same value under the name the FDT 1.2 runtime uses (a child's parameters changed).
        ParameterChanged = GeneralChildDataChanged
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeFactory
    {
        int SupportedFdtVersion { get; }
        void RegisterDtmRuntimeTypes(IBaseAspects baseAspects);
        IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset);
        ICatalogVerifier CreateCatalogVerifier(IBaseAspects baseAspects);
        /// <summary>
        /// Each scope factory is given the frame or project it serves along with the base aspects.
        /// </summary>
        IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects baseAspects, IDtmRuntimeFrame runtimeFrame);
        IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects baseAspects, IDtmRuntimeProject runtimeProject);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeFactoryFrameScope : IRuntimeFactory
    {
        IDeviceIdentificationEntry CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmRuntimeFactoryProjectScope
    {
        /// <summary>
        /// The result is the version-neutral base manager interface, created for the given
        /// environment.
        /// </summary>
        IDtmContainerManagerBase CreateDtmContainerManager(IEnvironment environment);
        IDtmRuntimeListItem CreateDtmListItem(IDtmData dtmData, ITypeInfoProvider typeInfoProvider);
        IDtmRuntimeListItem CreateDtmListItem(DtmNode dtmNode, IDtmData dtmData, MelmeNix.Runtime.ImportBehavior importBehavior);
        /// <summary>
        /// checkCatalog defaults to true, so callers must pass false explicitly to skip the catalog
        /// check.
        /// </summary>
        ITypeInfoProvider CreateTypeInfoProvider(DtmNode dtmNode, bool checkCatalog = true);
        Fdt.Dtm.TypeInfo GetActiveType(DtmNode dtmNode);
        /// <summary>
        /// There are two overloads: one builds a channel container from a DTM container and the
        /// other from environment comm channels, each for a channel id and the child's system tag.
        /// </summary>
        ICommChannelContainer CreateCommChannelContainer(IDtmContainer dtmContainer, string channelId, Guid childDtmSystemTag);
        ICommChannelContainer CreateCommChannelContainer(IEnvironmentCommChannels environmentCommChannels, string channelId, Guid childDtmSystemTag);
        CommChannelInfo GetEnvironmentCommChannelInfo(IEnvironmentCommChannels environmentCommChannels, string channelId);
    }
}
