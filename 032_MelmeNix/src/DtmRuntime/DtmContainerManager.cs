/*
 * Declares the contracts the DTM runtime uses for communication channel containers, child-event
 * dispatch, asynchronous callback jobs, the DTM catalog and the container manager. It holds no
 * implementation or state. Many members identify a DTM instance by a Guid system tag, while
 * catalog and channel members use string ids. Callback work follows the .NET IAsyncResult pattern:
 * AddJob queues a job and returns a handle, the job's Execute gets a completion delegate and a
 * cookie, and GetResult takes the handle. The container manager contract is split into a
 * version-neutral base and an FDT 1 extra part.
 */
using System;
using System.Collections.Generic;
using System.Text;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Registration;

using MelmeNix.DtmRuntime.Data;
using Fdt.Dtm;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// The handler receives the container being disposed, so one handler watching several channels
    /// can tell which one went away.
    /// </summary>
    public delegate void CommChannelContainerDisposed(ICommChannelContainer commChannelContainer);

    public interface ICommChannelContainer : IDisposable
    {
        event CommChannelContainerDisposed Disposed;

        string DtmId { get; }
        string DtmSystemGuiLabel { get; }
        // Fdt1.2.2
        bool HasSupportedProtocol { get; }
        // Fdt2.0
        IReadOnlyCollection<BusProtocol> SupportedProtocols { get; }

        // dtm events Fdt2.0
        bool ValidateAddChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor);
        /// <summary>
        /// Removal needs only the child's tag, while add and reposition also take the tag of a
        /// predecessor sibling, so a position is given relative to another child rather than by
        /// index.
        /// </summary>
        bool ValidateRemoveChild(Guid dtmSystemTag);
        bool ValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor);
        /// <summary>
        /// The On... members take the same parameters as the matching Validate... members and
        /// return nothing, so each add, remove and reposition has both a yes/no check and a
        /// notification.
        /// </summary>
        void OnChildAdded(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor);
        void OnChildRemoved(Guid dtmSystemTag);
        void OnChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor);


    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IChildDtmEventDispatcher : IDisposable
    {
        /// <summary>
        /// Takes child events one job at a time; HasRunningCallbackJob answers per DTM system tag,
        /// with the same signature as ICallbackQueue.HasRunningCallbackJob.
        /// </summary>
        void AddChildDtmEventJob(ChildDtmEventArguments eventArguments);
        bool HasRunningCallbackJob(Guid dtmSystemTag);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IAsynchronousCallbackJob
    {
        Guid OwnerDtmSystemTag { get; }
        /// <summary>
        /// The completion delegate takes a UInt64, the same type as cookie, so a job can report
        /// completion by handing back the cookie it was given.
        /// </summary>
        void Execute(Action<UInt64> notifyDone, UInt64 cookie);
        Object GetResult();
        void Cleanup();
    }

    public interface ICallbackQueue 
    {
        /// <summary>
        /// Shaped like the .NET asynchronous programming model: the returned IAsyncResult is the
        /// handle later passed to GetResult, asyncCallback is the completion callback and
        /// asyncState is the caller's object carried with the handle.
        /// </summary>
        IAsyncResult AddJob(IAsynchronousCallbackJob callbackJob, AsyncCallback asyncCallback,
            object asyncState);
        object GetResult(IAsyncResult asyncResult);
        bool HasRunningCallbackJob(Guid dtmSystemTag);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmCatalogData
    {
        IBaseAspects BaseAspects { get; }

        /// <summary>
        /// Each Create... method turns an array of typed catalog dataset rows into entry objects;
        /// the row type selects the overload, which is why CreateDeviceTypeInfos and
        /// CreateProtocolInfos accept several row kinds.
        /// </summary>
        IDataSetFormatEntry[] CreateDataSetFormatInfos(DTMCatalogDataset.DataSetFormatRow[] rows);
        IDtmVendorEntry[] CreateDtmVendorInfos(DTMCatalogDataset.DTMVendorRow[] rows);
        IDeviceVendorEntry[] CreateDeviceVendorInfos(DTMCatalogDataset.DeviceVendorRow[] rows);
        IDeviceClassificationEntry[] CreateDeviceClassificationInfos(DTMCatalogDataset.DeviceClassificationRow[] rows);
        IDeviceTypeInfoEntry[] CreateDeviceTypeInfos(DTMCatalogDataset.DeviceTypeRow[] rows);
        /// <summary>
        /// The only single-row member; all the other Create... members take and return arrays.
        /// </summary>
        IDeviceTypeInfoEntry CreateDeviceTypeInfo(DTMCatalogDataset.DeviceTypeRow row);
        IDeviceTypeInfoEntry[] CreateDeviceTypeInfos(DTMCatalogDataset.SupportedDataSetFormatsRow[] rows);
        IDtmInfoEntry[] CreateDtmInfos(DTMCatalogDataset.DTMInfoRow[] rows);
        IProtocolEntry[] CreateProtocolInfos(DTMCatalogDataset.ProtocolRow[] rows);
        IProtocolEntry[] CreateProtocolInfos(DTMCatalogDataset.SupportedProtocolsRow[] rows);
        IProtocolEntry[] CreateProtocolInfos(DTMCatalogDataset.RequiredProtocolsRow[] rows);
        ILanguageEntry[] CreateLanguageInfos(DTMCatalogDataset.LanguagesRow[] rows);
        ISupportedDataSetFormatEntry[] CreateSupportedDataSetFormatInfos(DTMCatalogDataset.SupportedDataSetFormatsRow[] rows);
        IDtmTypeEntry[] CreateDtmTypeInfos(DTMCatalogDataset.DTMTypeRow[] rows);
        IDeviceIdentificationEntry[] CreateDeviceIdentificationInfos(DTMCatalogDataset.DeviceIdentificationRow[] rows);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface ICatalogProxy : IDisposable
    {
        IDTMCatalog Catalog { get; }
        IDeviceTypeInfoEntry[] AllDeviceTypeInfos { get; }
        IDtmInfoEntry[] AllDtmInfos { get; }
        IDeviceTypeInfoEntry GetDeviceTypeInfoEntry(ITypeInfoProvider typeInfoProvider);
        bool IsInCatalog(ITypeInfoProvider typeInfo);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IHashCalculator : IDisposable
    {
        /// <summary>
        /// Hash and AppendContent are separate members, so content can be added over several calls
        /// before Hash is read.
        /// </summary>
        byte[] Hash { get; }
        void AppendContent(byte[] data);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmActiveProtocolsService
    {
        /// <summary>
        /// ActiveProtocols can be assigned directly, while SetActiveProtocolsToDtm accepts any
        /// IEnumerable&lt;BusProtocol&gt; rather than a read-only collection.
        /// </summary>
        IReadOnlyCollection<BusProtocol> ActiveProtocols { get; set; }
        bool InitializeActiveProtocols();
        void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> activeProtocols);
    }
}

namespace MelmeNix.DtmRuntime.Data
{
    public delegate void DataChangedEventHandler(object sender, string parameter);

    public interface ICustomizable
    {
        MelmeNix.Runtime.ICustomAttributes CustomAttributes { get; }
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface ITypeResolver
    {
        Type GetType(string typeName);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmContainerManagerBase
    {
        bool HasRunningDtm { get; }
        int DtmContainerCount { get; }
        event ProgressEventHandler Progress;
        /// <summary>
        /// Loads and lookups all return a DtmContainerHolder for a DTM's Guid system tag.
        /// </summary>
        DtmContainerHolder LoadDtm(Guid dtmSystemTag);
        DtmContainerHolder TryGetDtmContainer(Guid dtmSystemTag);
        DtmContainerHolder LoadDtmForGettingParent(Guid dtmSystemTag);
        /// <summary>
        /// Going online needs the channel container to connect through, plus a connect mode and a
        /// device-type check mode; going offline takes only the system tag and a force flag.
        /// </summary>
        void SetDtmOnline(Guid dtmSystemTag, ICommChannelContainer commContainer, Fdt.Dtm.ConnectMode connectMode, Fdt.Dtm.DeviceTypeCheckMode deviceTypeCheckMode);
        void SetDtmOffline(Guid dtmSystemTag, bool force);
        bool IsDtmBusy(Guid dtmSystemTag);
        void SetSystemGuiLabel(Guid dtmSystemTag);
        void ChangeCulture(System.Globalization.CultureInfo culture);

        void CloseAllOpenUserInterfacesOfAllDtms(bool forced);
        void DisposeAllDtms(bool forced);
        /// <summary>
        /// dtmsToExclude defaults to null, so callers that exclude nothing can leave it out.
        /// </summary>
        void DisposeUnusedDtms(bool disposeAllUnusedDtms, IReadOnlyList<string> dtmsToExclude = null);
        /// <summary>
        /// forced and callPrepareToRelease are independent flags, so a forced disposal can still
        /// choose whether to call prepare-to-release.
        /// </summary>
        void DisposeDtm(Guid dtmSystemTag, bool forced, bool callPrepareToRelease);
        void DisposeRequest(bool forced);
    }

    /// <summary>
    /// FDT 1-only members; IDtmContainerManager implements both this and the base interface.
    /// </summary>
    public interface IDtmContainerManagerFdt1Extra
    {
        void CollectUnusedSiblings(ITopologyNode parentNode);
        /// <summary>
        /// Returns a StringBuilder rather than void; progressCallback receives a string and an int
        /// for each report.
        /// </summary>
        StringBuilder SaveAllDtms(bool saveAll, Action<string, int> progressCallback);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmContainerFactory
    {
        /// <summary>
        /// The lifetime callback passed here is the channel through which a container reports its
        /// start and release, with the members declared on IDtmLifeTimeCallback.
        /// </summary>
        IDtmContainer CreateDtmContainer(StartDtmContainerArgs startArgs, IDtmLifeTimeCallback lifeTimeCallback);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface ICatalogVerifier
    {
        bool IsDtmChanged(DTMCatalogDataset catalogDataset);
    }
}

namespace MelmeNix.DtmRuntime.Data
{
    public interface IDatasetLockReceiver
    {
        void OnDatasetLocked(bool isLocked);
    }
}

namespace MelmeNix.DtmRuntime.Data
{
    public interface IDataInfoProvider : IBaseAspects, ILoggingAspectProvider
    {
        DataAccessModeEnum AccessMode { get; set; }
        string ProjectId { get; set; }
    }
}

namespace MelmeNix.DtmRuntime.Data
{
    public interface IDtmBulkDataManager
    {
        string GetAbsolutePath(string subDirectory);
        string GetPathWithEndingBackSlash(string path);
    }
}

namespace MelmeNix.DtmRuntime
{
    public interface IDtmSchemaInstaller
    {
        bool ReinstallSchemas(string busCategory, string dtmSchemaPath, bool copySubDirectoriesOfSchemaPath);
    }
}

namespace MelmeNix.DtmRuntime
{
    //----------------------------------------------------------------
    //Fdt2.0
    //----------------------------------------------------------------
    #region Enumeration IFdtCategoryManager
    public interface IFdtCategoryManager
    {
        /// <summary>
        /// Enumeration is stateful: GetFirstProgId and GetNextProgId take no category, so
        /// EnumClassesOfCategory must run first to choose it.
        /// </summary>
        void EnumClassesOfCategory(string catIdSymbolicName);
        string GetFirstProgId();
        string GetNextProgId();
        bool IsClassOfCategory(string progId, string catIdSymbolicName);
        /// <summary>
        /// ClearCache and IsClassOfCategory take no part in the first/next sequence.
        /// </summary>
        void ClearCache();
    }
    #endregion
}
