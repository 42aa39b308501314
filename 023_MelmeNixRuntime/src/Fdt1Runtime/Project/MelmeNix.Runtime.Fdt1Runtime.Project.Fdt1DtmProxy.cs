/*
 * Wraps one FDT 1.2.x DTM, held in an Fdt1DtmContainer, behind the frame's IFDT12xDTMProxy
 * interface. Through it callers read state, change parameters and bus addresses, run functions,
 * transfer data, scan hardware and produce reports. Most members forward to the container and wrap
 * failures with RuntimeFrameException.GetCausalException, while topology work goes through the
 * shared DtmList and DtmTopology. Initialize hands in those objects and must run before nearly any
 * member is used, because the constructor leaves the container null. Child block, module,
 * comm-channel and process-channel proxies are built lazily on first access and cached until
 * Dispose releases them.
 */
#define CODE_ANALYSIS
#pragma warning disable 1591

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    using Fdt;
    using Fdt.Datatypes;
    using Fdt.Dtm;
    using Fdt.FrameComponent.Utilities;
    using Fdt.Transformers;
    using Fdt.Utilities;
    using Ralronex.Fdt100;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.ComponentImplementation.Project;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
    using MelmeNix.Runtime.ComponentInterfaces.Project;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization.Schemas;
    using MelmeNix.Runtime.FdtInterop;
    using MelmeNix.Runtime.Resources;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Xml;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Security;
    using System.Security.Permissions;
    using System.Xml;
    using System.Xml.Xsl;

    /// <summary>
    /// Adds the FDT 1.2.x specifics to DtmProxyBase: per-DTM calls are routed through the
    /// Fdt1DtmContainer property, while list state and topology come from the DtmList and
    /// DtmTopology stored by Initialize.
    /// </summary>
    internal class Fdt1DtmProxy : DtmProxyBase, IFDT12xDTMProxy
    {
        /// <summary>
        /// Holder created by Initialize over the container's ClientReferences with this proxy as
        /// owner; Dispose(true) disposes it just before clearing the container reference.
        /// </summary>
        private ReferenceHolder _containerHolder;

        /// <summary>
        /// Shared topology used to find parent channels and child nodes and to switch this DTM
        /// online or offline; set only by Initialize.
        /// </summary>
        private DtmTopology _topology;
        /// <summary>
        /// Shared DTM list, indexed by DTM ID to reach list items (state, bus addresses, type info,
        /// container manager) for this DTM, its parent and its children.
        /// </summary>
        private DtmList _dtmList;
        /// <summary>
        /// Lazy caches: each stays null until its property is first read, then holds the collection
        /// built by the matching Create method until Dispose clears it.
        /// </summary>
        private DtmProxyCollection _btmProxies;
        private ModuleProxyCollection _moduleProxies;
        private CommChannelProxyCollection _commChannelProxies;
        private ProcessChannelProxyCollection _processChannelProxies;
        /// <summary>
        /// Created on the first ScanHardware call and kept afterwards; IsScanningForHardware and
        /// CancelScanHardware treat null as no scan having been started.
        /// </summary>
        private ScanManager _scanManager;
        /// <summary>
        /// Cached result of BuildCommChannelInfos; rebuilt when null or empty, and cleared by
        /// OnDtmParameterChanged while no comm-channel proxies exist.
        /// </summary>
        private ReadOnlyCollection<CommChannelInfo> _commChannelInfos;

        public Fdt1DtmProxy(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // The container stays null until Initialize runs, so members that touch
            // Fdt1DtmContainer fail on a proxy that was only constructed.
            Fdt1DtmContainer = null;
        }

        #region Construction & Destruction

        /// <summary>
        /// Runs Dispose(false), which only drops references; any exception is swallowed because an
        /// exception escaping a finalizer would end the process.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~Fdt1DtmProxy()
        {
            try
            {
                Dispose(false);
            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region Public Properties

        public bool HasBlocks
        {
            get
            {
                try
                {
                    // Counting forces the block collection to be built on first use, which loads
                    // every child block DTM through the container manager.
                    return Blocks.Count() > 0;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy057, ex);
                }
            }
        }

        public IDTMProxyList Blocks
        {
            get
            {
                try
                {
                    // Builds the block proxies once and caches them in _btmProxies; later reads
                    // return the same collection even if the topology has changed since.
                    return _btmProxies ?? (_btmProxies = CreateBtmProxyCollection());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy057, ex);
                }
            }
        }

        public FDTVersion FdtVersion
        {
            // Comes from the list item's type info, not from the container, so it only needs the
            // DTM ID and list stored by Initialize.
            get { return DTMDeviceTypeInfo.SupportedFDTVersion; }
        }

        public bool HasModules
        {
            // No own try/catch: failures while building the collection are already wrapped by the
            // Modules getter.
            get { return Modules.Count() > 0; }
        }

        public IModuleProxyList Modules
        {
            get
            {
                try
                {
                    // Lazily builds internal-module and module-DTM proxies into one collection and
                    // keeps it until Dispose.
                    return _moduleProxies ?? (_moduleProxies = CreateModuleProxyCollection());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy026, ex);
                }
            }
        }

        public bool HasCommChannels
        {
            get
            {
                try
                {
                    // Answers from the channel info list, not from the comm-channel proxies,
                    // though building that list can itself create the proxies for channels that
                    // lack protocol data.
                    return CommChannelInfos.Any();
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy027, ex);
                }
            }
        }

        public ReadOnlyCollection<CommChannelInfo> CommChannelInfos
        {
            get
            {
                try
                {
                    // An empty cached list is treated like a missing one, so for a DTM that
                    // reports no channels the list is rebuilt on every read.
                    if (_commChannelInfos == null || _commChannelInfos.Count == 0)
                    {
                        _commChannelInfos = BuildCommChannelInfos();
                    }
                    return _commChannelInfos;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy027, ex);
                }
            }
        }

        public ICommChannelProxyList CommChannels
        {
            get
            {
                try
                {
                    // Builds the comm-channel proxies once from the channel IDs in the parameter
                    // XML and caches them until Dispose.
                    return _commChannelProxies ?? (_commChannelProxies = CreateCommChannelProxyCollection());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy027, ex);
                }
            }
        }

        public bool HasProcessChannels
        {
            get
            {
                try
                {
                    // Counting forces the process-channel collection to be built on first use.
                    return ProcessChannels.Count() > 0;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy028, ex);
                }
            }
        }

        public IProcessChannelProxyList ProcessChannels
        {
            get
            {
                try
                {
                    // Built once from the parameter XML channel list; a failure inside the builder
                    // is logged there and yields the proxies gathered up to that point.
                    return _processChannelProxies ?? (_processChannelProxies = CreateProcessChannelProxies());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy029, ex);
                }
            }
        }

        #endregion


        #region interface IDTMProxy

        /// <summary>
        /// Implementation of IDTMProxy.DtmState
        /// </summary>
        DTMStateEnum IDTMProxy.DTMState
        {
            get
            {
                try
                {
                    // State comes from the shared list item for this DTM ID rather than from the
                    // container that IsOnline reads; the cast throws if the item is not an
                    // Fdt1DtmListItem, which the catch wraps.
                    Fdt1DtmListItem listItem = (Fdt1DtmListItem)_dtmList[DTMID];
                    return listItem.DTMState;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy037, ex);
                }
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.DTMID
        /// </summary>
        public string DTMID { get; private set; }

        /// <summary>
        /// Implementation of IDTMProxy.TAG
        /// </summary>
        public string TAG
        {
            // Both directions go straight to the container; the true flag is passed unchanged to
            // SetDtmTag.
            get { return Fdt1DtmContainer.GetDtmTag(); }
            set { Fdt1DtmContainer.SetDtmTag(value, true); }
        }

        /// <summary>
        /// Implementation of IDTMProxy.BusAddress
        /// </summary>
        public virtual BusAddress[] BusAddress
        {
            get
            {
                try
                {
                    // Bus addresses are read from the shared list item, not from the container; a
                    // wrong item type or a missing entry ends in the wrapped exception below.
                    Fdt1DtmListItem listItem = (Fdt1DtmListItem)_dtmList[DTMID];
                    return listItem.BusAddresses;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(null, FrameProjectResources.DTMProxy012, ex);
                }
            }
        }

        // ##### Begin new device information functions #####

        public DeviceStatusEnum DeviceStatus
        {
            get
            {
                // A DTM whose COM object lacks IDtmOnlineDiagnosis reports notSupported instead of
                // throwing, and the request is logged.
                var onlineDiagnosis = Fdt1DtmContainer.Fdt12XDtmObject as IDtmOnlineDiagnosis;
                if (onlineDiagnosis == null)
                {
                    LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy042);
                    return DeviceStatusEnum.notSupported;
                }

                try
                {
                    // The diagnosis is read over a connection, so an offline DTM is first
                    // connected with automatic mode selection; it is not taken offline again
                    // afterwards.
                    if (Fdt1DtmContainer.DtmState < DTMStateEnum.online)
                    {
                        GoOnline(ConnectMode.autoSelection);
                    }

                    LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels);

                    var result = onlineDiagnosis.GetDeviceStatus();
                    // An empty reply is treated as failure; like every other exception in this
                    // block it ends up wrapped in DTMFunctionNotSupportedException.
                    if (string.IsNullOrEmpty(result))
                    {
                        throw new DTMException(this, Fdt1DtmContainer.DtmId, FrameProjectResources.DTMProxy044);
                    }

                    // Maps the statusFlag attribute of the reply to the enum; see
                    // GetDeviceStatusFromXml.
                    var deviceStatus = GetDeviceStatusFromXml(result);
                    return deviceStatus;
                }
                catch (Exception ex)
                {
                    throw new DTMFunctionNotSupportedException(this, Fdt1DtmContainer.DtmId, FrameProjectResources.DTMProxy014, ex);
                }
            }
        }

        public virtual bool IsBusy
        {
            get
            {
                try
                {
                    return Fdt1DtmContainer.IsBusy;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy015, ex);
                }
            }
        }

        public virtual bool IsGUIOpened
        {
            get
            {
                try
                {
                    return Fdt1DtmContainer.HasOpenUserInterfaces;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy016, ex);
                }
            }
        }

        public DTMParameterXml DTMParameters
        {
            get
            {
                try
                {
                    // Each read wraps the container's current parameter XML in a new
                    // DTMParameterXml, so every read reflects the latest parameters.
                    return new DTMParameterXml(Fdt1DtmContainer.DtmParameterXml);
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy017, ex);
                }
            }
            set
            {
                try
                {
                    // The null check sits in a block that only catches InvalidCastException, so
                    // ArgumentNullException reaches the caller unwrapped and Save is not reached.
                    if (value == null)
                    {
                        throw new ArgumentNullException("value");
                    }
                    Fdt1DtmContainer.DtmParameterXml = value.FdtXml;
                }
                catch (InvalidCastException cex)
                {
                    // An InvalidCastException while assigning is only logged as a warning; the
                    // Save below still runs.
                    LogEvent(LogEventTypeEnum.warning, cex.Message);
                }
                try
                {
                    // Saving is attempted after every assignment, and its failures are wrapped
                    // with their own resource message.
                    Save();
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy023, ex);
                }
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.Online
        /// </summary>
        public virtual bool IsOnline
        {
            get
            {
                try
                {
                    // Any state from online upwards counts as online, which depends on the
                    // declared order of DTMStateEnum.
                    return Fdt1DtmContainer.DtmState >= DTMStateEnum.online;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy031, ex);
                }
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.IsScanningForHardware.
        /// </summary>
        public bool IsScanningForHardware
        {
            get
            {
                // Without hardware identification support there can be no scan, so the scan
                // manager is not consulted.
                if (!SupportsHardwareScan)
                {
                    return false;
                }

                return _scanManager != null && _scanManager.IsScanActive;
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.SupportedOnlineTransfer.
        /// </summary>
        public SupportedTransfer SupportedOnlineTransfer
        {
            get
            {
                // A DTM without online functions supports no transfer at all.
                if (!Fdt1DtmContainer.SupportsOnlineFunctions)
                {
                    return SupportedTransfer.none;
                }

                // Any DTM with online functions is reported as supporting both upload and
                // download; no finer check is made here.
                return SupportedTransfer.upload | SupportedTransfer.download;
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.SupportsHardwareScan.
        /// </summary>
        public bool SupportsHardwareScan
        {
            // Support is decided only by whether the DTM's COM object implements
            // IDtmHardwareIdentification.
            get { return Fdt1DtmContainer.Fdt12XDtmObject is IDtmHardwareIdentification; }
        }

        /// <summary>
        /// Implements IDTMProxy.DTMListInfo
        /// </summary>
        public virtual DTMItemInfoListXml DTMInstanceDataList
        {
            get
            {
                return Fdt1DtmContainer.GetDtmInstanceDataList();
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.FDTDTM
        /// </summary>
        public virtual IDtm FDTDTM
        {
            get
            {
                try
                {
                    // Only for FDT 1.2.x type info providers is the ProgID logged before the DTM's
                    // COM object is returned.
                    if (Fdt1DtmContainer.DtmDeviceTypeInfo is Fdt12xTypeInfoProvider)
                    {
                        var message = string.Format(
                            CultureInfo.InvariantCulture,
                            FrameProjectResources.DTMProxy003,
                            (Fdt1DtmContainer.DtmDeviceTypeInfo as Fdt12xTypeInfoProvider).DtmProgId,
                            Fdt1DtmContainer.DtmDeviceTypeInfo.Name);
                        LogEvent(LogEventTypeEnum.info, message);
                    }
                    return Fdt1DtmContainer.Fdt12XDtmObject;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy021, ex);
                }
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.TypeInfo
        /// </summary>
        public virtual TypeInfoProvider DTMDeviceTypeInfo
        {
            // Type info comes from the list item, so FdtVersion and anything built on it work
            // without the container.
            get { return _dtmList[DTMID].DTMTypeInfo; }
        }

        /// <summary>
        /// Implementation of IDTMProxy.ProcessID
        /// </summary>
        public int DTMProcessID
        {
            get
            {
                // The process ID is read from the container on each access.
                var pid = Fdt1DtmContainer.DtmProcessId;
                return pid;
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.FDTXmlFunctions
        /// </summary>
        public virtual string FDTXmlFunctions
        {
            get
            {
                try
                {
                    // Returns the container's function XML as is; DTMFunctions, AvailableReports,
                    // DefaultFunctionId and OpenGUI all parse this string.
                    return Fdt1DtmContainer.DtmFunctionsXml;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy004, ex);
                }
            }
        }

        Fdt.Dtm.Functions.FunctionInfo IProxyBaseFunctions.DTMFunctions
        {
            get
            {
                // A fresh FunctionInfo is parsed from FDTXmlFunctions on each read, so the result
                // reflects the DTM's function XML at call time.
                var functionInfo = new Fdt.Dtm.Functions.FunctionInfo();
                var functionSchema = new DtmFunctionsSchema();
                functionSchema.ParseFdtElement(FDTXmlFunctions, functionInfo);

                return functionInfo;
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.DefaultFunctionId
        /// </summary>
        public String DefaultFunctionId
        {
            get
            {
                // Reads the DoNotDetectOptionalDefaultFunctionId key from the application
                // settings, with false as the default.
                var doNotDetectOptionalDefaultFunctionId = Settings.GetSetting(
                    "configuration/appSettings/settings/add[@key = \"DoNotDetectOptionalDefaultFunctionId\"]", false);
                if (doNotDetectOptionalDefaultFunctionId)
                {
                    LogEvent(LogEventTypeEnum.info, "No optional default function ID will be detected!");
                }

                // Whether the DTM is connected is passed to XmlFunctions.GetDefaultFunctionId
                // together with the function XML and the setting, which decide the result; OpenGUI
                // treats a null result as nothing to open.
                var isDtmConnected = Fdt1DtmContainer.DtmState >= DTMStateEnum.online;
                var defaultFunctionId = XmlFunctions.GetDefaultFunctionId(
                            FDTXmlFunctions,
                            isDtmConnected,
                            doNotDetectOptionalDefaultFunctionId);
                return defaultFunctionId;
            }
        }

        public Fdt.Dtm.Reporting.ReportInfo AvailableReports
        {
            get
            {
                // Reports are parsed from the same function XML as DTMFunctions, again freshly on
                // each read; DoesCorrespondingReportExist walks this tree.
                var reportInfo = new Fdt.Dtm.Reporting.ReportInfo();
                var reportSchema = new DtmReportsSchema();
                reportSchema.ParseFdtElement(FDTXmlFunctions, reportInfo);
                return reportInfo;
            }
        }

        /// <summary>
        /// Implements IDTMProxy.HideIdentificationAreaOnUiFunctions
        /// </summary>
        public bool HideIdentificationAreaOnUiFunctions { get; set; }
        #endregion

        internal Fdt1DtmContainer Fdt1DtmContainer { get; private set; }

        #region Public Methods

        /// <summary>
        /// Implementation of IFDT12xDTMProxy  - no event will be fired to renew the UI Area due to address changes
        /// </summary>
        /// <param name="childIDs">Array of DTM identifiers of child DTMs which should be taken into the device list.</param>
        public void SetChildBusAddresses(string[] childIDs)
        {
            // Null is rejected before the version check, so it throws even for DTMs whose version
            // would make the call a no-op.
            if (childIDs == null)
            {
                throw new ArgumentNullException("childIDs");
            }

            // Only FDT 1.2.1 DTMs handle the ID-only form; for any other version the call returns
            // silently without changing anything.
            if (FdtVersion != FDTVersion.FdtVersion121)
            {
                return;
            }
            else
            {
                var childBusAddressList = new List<ChildBusAddress>();
                foreach (var childID in childIDs)
                {
                    // Each child is wrapped with a null first argument and its ID, then the array
                    // overload groups them by communication channel.
                    var address = new ChildBusAddress(null, childID);
                    childBusAddressList.Add(address);
                }

                // Whether the DTM may show its own user interface during addressing follows the
                // list's FrameHasGui flag.
                var showUi = _dtmList.FrameHasGui ? ChildBusAddress.ShowUserInterfaceEnum.showUserInterface : ChildBusAddress.ShowUserInterfaceEnum.hideUserInterface;
                SetChildBusAddresses(childBusAddressList.ToArray(), showUi);
            }
        }

        public string GetMatchingBusAddress(Guid protocolId)
        {
            return Fdt1DtmContainer.GetMatchingBusAddress(protocolId);
        }

        public ICustomBusAddress GetCustomBusAddress(Guid protocolId)
        {
            return Fdt1DtmContainer.GetCustomBusAddress(protocolId, false);
        }

        public IEnumerable<BusCategory> GetActiveProtocols()
        {
            return Fdt1DtmContainer.ActiveProtocols;
        }

        /// <summary>
        /// Implementation of IDisposable
        /// </summary>
        public virtual void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Implementation of IDTMProxy.SaveDTM
        /// </summary>
        public virtual void Save()
        {
            Fdt1DtmContainer.SaveDtm();
        }
        #endregion

        public void SetChildBusAddresses(ChildBusAddress[] addresses, ChildBusAddress.ShowUserInterfaceEnum handling)
        {
            if (addresses == null)
            {
                throw new ArgumentNullException("addresses");
            }

            // An empty array is rejected, whereas null entries inside a non-empty array are
            // skipped below.
            if (addresses.Length == 0)
            {
                throw new DTMAddressSettingException(this, DTMID, FrameProjectResources.DTMProxy012, null);
            }

            try
            {
                // Children are grouped by the comm channel of this DTM they hang on, because
                // SetChildrenAdresses is called once per channel. Example: addresses for children
                // C1 and C2 on channel A and C3 on channel B give two calls, one with two devices
                // and one with one.
                var addressesByCommChannel = new Dictionary<string, IList<ChildBusAddress>>();

                foreach (var address in addresses)
                {
                    if (address != null)
                    {
                        // The cast throws if the child ID is not a topology node of the expected
                        // kind; the outer catch wraps that.
                        var node = (IDTMTopologyNode)_topology.AllNodes[address.DTMID];
                        var commChannelId = node.GetCommChannelID(DTMID);
                        IList<ChildBusAddress> list;

                        if (!addressesByCommChannel.ContainsKey(commChannelId))
                        {
                            list = new List<ChildBusAddress>();
                            addressesByCommChannel.Add(commChannelId, list);
                        }
                        else
                        {
                            list = addressesByCommChannel[commChannelId];
                        }

                        list.Add(address);
                    }
                }

                foreach (var commChannelId in addressesByCommChannel.Keys)
                {
                    // Copies the grouped list into an array because CreateDtmDeviceListXml takes
                    // ChildBusAddress[].
                    var addressesForCommChannelAsList = (IList)addressesByCommChannel[commChannelId];
                    var addressesForCommChannel = new ChildBusAddress[addressesForCommChannelAsList.Count];
                    addressesForCommChannelAsList.CopyTo(addressesForCommChannel, 0);

                    // The channel is looked up in the lazily built CommChannels collection and
                    // must offer IFdtChannelSubTopology2, or addressing through it is reported as
                    // unsupported.
                    var communicationChannel = (IFDT12xCommChannelProxy)CommChannels[commChannelId];
                    IFdtCommunication fdtChannelSubTopologyNotCasted = communicationChannel.FDTChannel;
                    IFdtChannelSubTopology2 subTopology = fdtChannelSubTopologyNotCasted as IFdtChannelSubTopology2;
                    if (subTopology == null)
                    {
                        throw new DTMFunctionNotSupportedException(this, DTMID, FrameProjectResources.DTMProxy013);
                    }

                    var devicesXml = CreateDtmDeviceListXml(addressesForCommChannel, handling);
                    try
                    {
                        LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy060);
                        // The reply is a DTMDeviceListSchema document; an empty reply counts as
                        // failure, and any errorInfo other than ok is turned into an exception by
                        // InspectResponseForErrors.
                        var respons = subTopology.SetChildrenAdresses(devicesXml);
                        if (string.IsNullOrEmpty(respons))
                        {
                            throw new DTMAddressSettingException(this, DTMID, FrameProjectResources.DTMProxy061, null);
                        }
                        InspectResponseForErrors(respons);
                    }
                    catch (Exception ex)
                    {
                        // Every failure for a channel, including the two exceptions above, is
                        // rewrapped as DTMAddressSettingException and then wrapped once more by
                        // the outer catch; channels after a failing one are not addressed.
                        throw new DTMAddressSettingException(this, DTMID, FrameProjectResources.DTMProxy013, null, ex);
                    }
                }
                // Saved once after every channel accepted its addresses; a failure in any channel
                // skips the save.
                Save();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy013, ex);
            }
        }

        public void SetBusAddress(bool useDtmUserInterface, BusAddress busAddress)
        {
            try
            {
                string parentDtmId = null;
                // Finds the parent DTM and the parent's channel this DTM is attached to;
                // parentDtmId is filled through the ref argument.
                var parentCommChannelId = _topology.GetParentCommChannelId(DTMID, ref parentDtmId);

                var listItem = _dtmList[parentDtmId];
                var fdtVersion = listItem.DTMTypeInfo.SupportedFDTVersion;
                // FDT 2 parents are refused with a pointer to the parent-side call, and any parent
                // version other than 1.2.x is refused too.
                if (fdtVersion.IsFdt2X)
                {
                    throw new RuntimeFrameException(this, "In order to set the Bus address of a FDT 1.2.x child DTM which has an FDT2 parent, use the IFdt2DTMProxy.SetChildBusAddresses on the parent.");
                }
                if (!fdtVersion.IsFdt12X)
                {
                    throw new RuntimeFrameException(this, "The parent DTM has an unsupported FDT Version.");
                }

                // Opens a proxy for the parent; both it and the channel proxy are disposed when
                // the blocks end, after Save has run.
                using (IDTMProxy proxy = listItem.OpenDTM())
                {
                    using (var commChannelProxy = (IFDT12xCommChannelProxy)proxy.GetCommChannelByChannelId(parentCommChannelId))
                    {
                        // A parent channel without IFdtChannelSubTopology2 cannot take a device
                        // list, so the address is set on this DTM's own container instead.
                        var fdtChannel = commChannelProxy.FDTChannel as IFdtChannelSubTopology2;
                        if (fdtChannel == null)
                        {
                            Fdt1DtmContainer.SetBusAddress(busAddress);
                        }
                        else
                        {
                            // Builds a one-device list whose systemTag is this DTM's ID; the flag
                            // maps to openUserInterface or noUserInterface.
                            var devicesXml = CreateDtmDeviceListXml(busAddress, useDtmUserInterface, DTMID);
                            try
                            {
                                LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy060);
                                var respons = fdtChannel.SetChildrenAdresses(devicesXml);
                                if (string.IsNullOrEmpty(respons))
                                {
                                    throw new DTMAddressSettingException(this, parentDtmId, FrameProjectResources.DTMProxy061, null);
                                }
                                InspectResponseForErrors(respons);
                            }
                            catch (Exception ex)
                            {
                                // Failures on this path carry the parent DTM ID and are then
                                // wrapped again by the outer catch.
                                throw new DTMAddressSettingException(this, parentDtmId, FrameProjectResources.DTMProxy013, null, ex);
                            }
                        }
                        // This DTM is saved after either path, still inside the parent's using
                        // blocks.
                        Save();
                    }
                }
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy013, ex);
            }
        }

        public virtual DTMItemListXml ReadDTMInstanceData(DTMItemSelectionListXml itemSelectionList)
        {
            if (itemSelectionList == null)
            {
                throw new ArgumentNullException("itemSelectionList");
            }

            // Null is rejected here; the container performs the read and returns the result list.
            var dtmItemListXml = Fdt1DtmContainer.ReadDtmInstanceData(itemSelectionList);
            return dtmItemListXml;
        }

        public virtual DTMItemListXml WriteDTMInstanceData(DTMItemListXml itemList)
        {
            if (itemList == null)
            {
                throw new ArgumentNullException("itemList");
            }

            // Null is rejected here; the container performs the write and its returned list is
            // passed back unchanged.
            var dtmItemListXml = Fdt1DtmContainer.WriteDtmInstanceData(itemList);
            return dtmItemListXml;
        }

        public virtual bool ExecuteDefaultFunction()
        {
            // Runs the default function non-modally; returns false when there is none.
            return OpenGUI(false);
        }

        public virtual bool OpenGUI(bool modal)
        {
            try
            {
                var defaultFunctionId = DefaultFunctionId;
                // A null default function ID means nothing can be opened, which is reported as
                // false rather than an exception.
                if (defaultFunctionId == null)
                {
                    return false;
                }

                ExecuteFunction(defaultFunctionId, modal);
                return true;
            }
            catch (EnvironmentBrokenException)
            {
                // We don't want to wrap those exceptions because we need them in the dialogs.
                throw;
            }
            catch (Exception ex)
            {
                // Any other failure, including one from ExecuteFunction, is wrapped with the
                // DTMProxy005 resource message.
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy005, ex);
            }
        }

        public virtual bool OpenGUI(ApplicationId applicationId)
        {
            return OpenGUI(applicationId, false);
        }

        public virtual bool OpenGUI(ApplicationId applicationId, bool modal)
        {
            // The application ID is matched in the function XML by the enum's string form with an
            // fdt prefix.
            var applicationIdString = "fdt" + applicationId;

            try
            {
                // Matches either a StandardFunction or a Function element anywhere below the FDT
                // root whose application ID equals that string; SelectSingleNode takes the first
                // match in document order.
                var xpath = "ns:FDT//ns:StandardFunction[appId:ApplicationId/@applicationId='" + applicationIdString + "']" +
                    "|" +
                    "ns:FDT//ns:Function[appId:FDTApplicationIds/appId:ApplicationId/@applicationId='" + applicationIdString + "']";

                // XmlResolver is null, so loading the function XML resolves no external resources.
                var xmlDoc = new XmlDocument { XmlResolver = null };
             
                var visitor = new XmlNamespaceManager(xmlDoc.NameTable);
                // The prefixes bind the x-schema namespace URIs used in the function XML; the
                // XPath above only finds elements in these namespaces.
                visitor.AddNamespace("ns", @"x-schema:DTMFunctionsSchema.xml");
                visitor.AddNamespace("fdt", @"x-schema:FDTDataTypesSchema.xml");
                visitor.AddNamespace("appId", @"x-schema:FDTApplicationIdSchema.xml");
                xmlDoc.LoadXml(FDTXmlFunctions);

                var functionNode = (XmlElement)xmlDoc.SelectSingleNode(xpath, visitor);
                if (functionNode == null)
                {
                    return false;
                }
                var statusElement = (XmlElement)functionNode.SelectSingleNode("ns:Status", visitor);
                if (statusElement != null)
                {
                    var enabledAttributeNode = functionNode.SelectSingleNode("ns:Status/@enabled", visitor);
                    // A function whose Status has enabled equal to 0 is treated as unavailable and
                    // reported as false.
                    if (enabledAttributeNode.Value == "0")
                    {
                        return false;
                    }
                }

                // The function ID must be an attribute on the matched element; without it there is
                // nothing to execute.
                var functionIdAttribute = functionNode.GetAttributeNode("functionId");
                if (functionIdAttribute == null)
                {
                    return false;
                }
                ExecuteFunction(functionIdAttribute.Value, modal);
                return true;
            }
            catch (EnvironmentBrokenException)
            {
                // We don't want to wrap those exceptions because we need them in the dialogs.
                throw;
            }
            catch (System.Reflection.TargetInvocationException)
            {
                // TargetInvocationException passes through unwrapped, like
                // EnvironmentBrokenException; all others become a DTMException naming the
                // application ID.
                throw;
            }
            catch (Exception ex)
            {
                var messageWithAppId = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.DTMProxy006, applicationId);
                throw new DTMException(this, DTMID, messageWithAppId, ex);
            }
        }

        public virtual void CloseAllGUIs()
        {
            try
            {
                Fdt1DtmContainer.CloseAllOpenedUserInterfaces(false);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy025, ex);
            }
        }

        public Guid ExecuteFunction(Fdt.Dtm.Functions.FunctionItem functionItem)
        {
            if (functionItem == null)
            {
                throw new ArgumentNullException("functionItem");
            }

            // The identifier starts empty, so an item that is neither an executable nor a document
            // function is rejected below.
            string identifier = string.Empty;
            var commandFunction = functionItem as Fdt.Dtm.Functions.ExecutableFunction;
            if (commandFunction != null)
            {
                identifier = commandFunction.FunctionId.ToString(CultureInfo.InvariantCulture);
            }

            var documentFunction = functionItem as Fdt.Dtm.Functions.DocumentFunction;
            if (documentFunction != null)
            {
                // For document functions the document's original path or URL string is used as the
                // identifier and executed the same way as a function ID.
                identifier = documentFunction.Document.PathOrUrl.OriginalString;
            }

            if (string.IsNullOrEmpty(identifier))
            {
                throw new ArgumentException("There is no valid function identifier to be executed.", "functionItem");
            }

            try
            {
                // Executes non-modally; the returned Guid is always empty here.
                ExecuteFunction(identifier);

                return Guid.Empty;
            }
            catch (EnvironmentBrokenException)
            {
                // We don't want to wrap those exceptions because we need them in the dialogs.
                throw;
            }
            catch (System.Reflection.TargetInvocationException)
            {
                throw;
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DTMID, RuntimeFrameResources.DtmExceptionExceptionDuringExecutionOfFunction, ex);
            }
        }

        public void ExecuteCommandFunction(Fdt.Dtm.Functions.ExecutableFunction commandFunction, Fdt.FdtList<Fdt.Dtm.Functions.FunctionArgument> functionArguments)
        {
            // Validates the command, then dispatches it through the IProxyBaseFunctions interface.
            if (commandFunction == null)
            {
                throw new ArgumentNullException("commandFunction");
            }

            (this as IProxyBaseFunctions).ExecuteFunction(commandFunction);
        }

        public void ExecuteFunction(string functionId, bool modal)
        {
            // Null and empty IDs are rejected with different exception types before the container
            // is reached.
            if (string.IsNullOrEmpty(functionId))
            {
                if (functionId == null)
                {
                    throw new ArgumentNullException("functionId", RuntimeFrameResources.ArgumentNullExceptionInvalidFunctionId);
                }
                else
                {
                    throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidFunctionId, "functionId");
                }
            }

            try
            {
                // The container runs the function, modally or not as requested; failures other
                // than EnvironmentBrokenException are wrapped with the function ID in the message.
                Fdt1DtmContainer.ExecuteFunction(functionId, modal);
            }
            catch (EnvironmentBrokenException)
            {
                // We don't want to wrap those exceptions because we need them in the dialogs.
                throw;
            }
            catch (Exception ex)
            {
                var message = string.Format(
                    CultureInfo.InvariantCulture,
                    FrameProjectResources.DTMProxy007,
                    functionId);
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.GetReport.
        /// </summary>
        public string GetReport(int reportId, Uri directoryPath)
        {
            if (directoryPath == null)
            {
                throw new ArgumentNullException("directoryPath");
            }

            // Only report IDs found among the executable reports of AvailableReports are accepted.
            if (!DoesCorrespondingReportExist(reportId))
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionSpecifiedReportDoesNotExist);
            }

            // The default stylesheet is an embedded resource of this assembly; a missing or empty
            // stream is an error.
            var stylesheet = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("MelmeNix.Runtime.ComponentInterfaces.Transformations.DtmDocumentationStyle.xsl");
            if (stylesheet == null || stylesheet.Length == 0)
            {
                throw new RuntimeFrameException(this, "Lost style sheet resource used for report.");
            }

            var transformer = new XslTransform();
            try
            {
                // The stylesheet reader resolves external references only through a resolver
                // granted no permissions, including no web access, and DTDs are prohibited.
                var permissions = new PermissionSet(PermissionState.None);
                permissions.AddPermission(new WebPermission(PermissionState.None));
                var resolver = new XmlSecureResolver(new XmlUrlResolver(), permissions);
                using (var styleSheetReader = new XmlTextReader(stylesheet) { ProhibitDtd = true,  XmlResolver = resolver })
                {
                    transformer.Load(styleSheetReader);
                }
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(this, "The style sheet resource used for report was broken.", ex);
            }

            // true: a private stylesheet inside the documentation is honoured, and output of the
            // built-in stylesheet is normalised to XHTML.
            return GetReport(reportId, directoryPath, transformer, true);
        }

        /// <summary>
        /// Implementation of IDTMProxy.GetReport.
        /// </summary>
        public string GetReport(int reportId, Uri directoryPath, string styleSheet)
        {
            if (directoryPath == null)
            {
                throw new ArgumentNullException("directoryPath");
            }

            if (styleSheet == null)
            {
                throw new ArgumentNullException("styleSheet");
            }

            // This overload does its own null checks and loads the caller's stylesheet with the
            // same restricted resolver and DTD ban.
            var transformer = new XslTransform();
            try
            {
                using (var stylesheetStringReader = new StringReader(styleSheet))
                {
                    var permissions = new PermissionSet(PermissionState.None);
                    permissions.AddPermission(new WebPermission(PermissionState.None));
                    var resolver = new XmlSecureResolver(new XmlUrlResolver(), permissions);
                    using (var styleSheetReader = new XmlTextReader(stylesheetStringReader) { ProhibitDtd = true, XmlResolver = resolver })
                    {
                        transformer.Load(styleSheetReader);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any load failure is reported as a bad argument, because the stylesheet came from
                // the caller.
                throw new ArgumentException("Invalid XSL style sheet.", "styleSheet", ex);
            }

            // false: the caller's stylesheet is always used and its output is written unchanged.
            return GetReport(reportId, directoryPath, transformer, false);
        }

        /// <summary>
        /// Implementation of IDTMProxy.GetFunctionStatusChecked.
        /// </summary>
        public bool GetFunctionStatusChecked(int functionId)
        {
            // Delegates to the container for the given function ID.
            return Fdt1DtmContainer.GetFunctionStatusChecked(functionId);
        }

        /// <summary>
        /// Implementation of IDTMProxy.GoOnline.
        /// </summary>
        public virtual void GoOnline(ConnectMode connectMode)
        {
            // An empty parent node ID is passed on to the topology.
            GoOnline(connectMode, String.Empty);
        }

        /// <summary>
        /// Implementation of IDTMProxy.GoOnline.
        /// </summary>
        public virtual void GoOnline(ConnectMode connectMode, string parentNodeId)
        {
            try
            {
                // The topology performs the connect for this DTM ID with the given mode and parent
                // node ID.
                _topology.SetDtmOnline(connectMode, DTMID, parentNodeId);
            }
            catch (Exception ex)
            {
                // DTMExceptions are logged and rethrown as they are; any other exception is
                // wrapped.
                if (ex is DTMException)
                {
                    LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy029);
                    throw;
                }
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy029, ex);
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.GoOffline.
        /// </summary>
        public virtual void GoOffline(bool forced)
        {
            try
            {
                // Disconnecting also goes through the topology, with the forced flag passed
                // unchanged.
                _topology.SetDtmOffline(DTMID, forced);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy030, ex);
            }
        }

        /// <summary>
        /// The SuppressMessage attributes only reach code analysis because CODE_ANALYSIS is defined
        /// at the top of the file.
        /// </summary>
        [SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals")]
        public virtual void UploadParameters()
        {
            try
            {
                // An offline DTM is connected first, its instance data list is read, and the
                // container's delay is waited before uploading.
                if (Fdt1DtmContainer.DtmState < DTMStateEnum.online)
                {
                    GoOnline(ConnectMode.autoSelection);

                    // The value is not used further; the CA1804 suppression above covers this
                    // local.
                    var deviceInfo = DTMInstanceDataList;

                    // The wait happens only when the container reports a positive delay, and only
                    // after a connect made by this call.
                    if (Fdt1DtmContainer.DtmOnlineOperationDelay > 0)
                    {
                        new DynamicWaitEvent.Win32Event(false).Wait(Fdt1DtmContainer.DtmOnlineOperationDelay);
                    }
                }

                Fdt1DtmContainer.UploadParameters();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy032, ex);
            }
        }

        public virtual void DownloadParameters()
        {
            try
            {
                // Same connect-and-wait sequence as UploadParameters, without reading the instance
                // data list.
                if (Fdt1DtmContainer.DtmState < DTMStateEnum.online)
                {
                    GoOnline(ConnectMode.autoSelection);

                    if (Fdt1DtmContainer.DtmOnlineOperationDelay > 0)
                    {
                        new DynamicWaitEvent.Win32Event(false).Wait(Fdt1DtmContainer.DtmOnlineOperationDelay);
                    }
                }
                Fdt1DtmContainer.DownloadParameters();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy033, ex);
            }
        }

        public bool CancelOperation()
        {
            try
            {
                // InvalidOperationException from the container reaches the caller unchanged;
                // everything else is wrapped.
                return Fdt1DtmContainer.CancelOperation();
            }
            catch (InvalidOperationException) // No exception wrapping!
            {
                throw;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy034, ex);
            }
        }

        /// <summary>
        /// Start asynchronous reading of all DTM device data objects.
        /// </summary>
        public void ReadDTMDeviceDataList(DTMDeviceDataListReadHandler callback)
        {
            if (callback == null)
            {
                throw new ArgumentNullException("callback");
            }

            try
            {
                // Unlike ReadDTMDeviceData, no connection is made first.
                Fdt1DtmContainer.ReadDtmDeviceDataList(callback);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy065, ex);
            }
        }

        /// <summary>
        /// Start asynchronous reading of a selection of device data objects.
        /// </summary>
        public void ReadDTMDeviceData(DTMItemSelectionListXml itemSelectionList, DTMDeviceDataReadWriteHandler callback)
        {
            if (itemSelectionList == null)
            {
                throw new ArgumentNullException("itemSelectionList");
            }
            if (callback == null)
            {
                throw new ArgumentNullException("callback");
            }

            try
            {
                // Connects first when offline; WriteDTMDeviceData below does not.
                if (Fdt1DtmContainer.DtmState < DTMStateEnum.online)
                {
                    GoOnline(ConnectMode.autoSelection);
                }
                Fdt1DtmContainer.ReadDtmDeviceData(itemSelectionList, callback);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy066, ex);
            }
        }

        /// <summary>
        /// Start asynchronous writing of a selection of device data objects.
        /// </summary>
        public void WriteDTMDeviceData(DTMItemListXml itemList, DTMDeviceDataReadWriteHandler callback)
        {
            if (itemList == null)
            {
                throw new ArgumentNullException("itemList");
            }
            if (callback == null)
            {
                throw new ArgumentNullException("callback");
            }

            try
            {
                Fdt1DtmContainer.WriteDtmDeviceData(itemList, callback);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy067, ex);
            }
        }

        /// <summary>
        /// Cancel the last asynchronous operation of reading or writing a selection of device data objects.
        /// </summary>
        /// <returns>Returns TRUE if an asynchronous operation was cancelled.</returns>
        public bool CancelDTMDeviceDataOperation()
        {
            // Passed straight through with no wrapping, so container exceptions reach the caller
            // as they are.
            var success = Fdt1DtmContainer.CancelDtmDeviceDataOperation();
            return success;
        }

        /// <summary>
        /// Implementation of IDTMProxy.ScanHardware.
        /// </summary>
        public void ScanHardware(DTMScanResultHandler callback)
        {
            if (callback == null)
            {
                throw new ArgumentNullException("callback", FrameProjectResources.DTMProxy070);
            }

            // The scan manager is created on the first request, even if the checks below then
            // reject it, and is reused for later scans.
            if (_scanManager == null)
            {
                _scanManager = new ScanManager(this, Fdt1DtmContainer);
            }

            // A busy DTM cannot start a scan; this is checked before scan support.
            if (IsBusy)
            {
                throw new DTMScanRequestException(this, DTMID, FrameProjectResources.DTMProxy071);
            }

            if (!SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, DTMID, FrameProjectResources.DTMProxy069);
            }

            try
            {
                // The busy flag is set before connecting so the DTM reads as busy while the scan
                // starts; it is cleared here only if starting fails, and a successful
                // CancelScanHardware also clears it.
                _scanManager.Fdt1DtmContainer.SetDtmBusyState(true);

                GoOnline(ConnectMode.autoSelection);
                _scanManager.HardwareScan(callback);
            }
            catch (Exception ex)
            {
                _scanManager.Fdt1DtmContainer.SetDtmBusyState(false);
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy073, ex);
            }
        }

        /// <summary>
        /// Implementation of IDTMProxy.CancelScanHardware.
        /// </summary>
        public bool CancelScanHardware()
        {
            // Unsupported scanning is an error even when no scan was ever started.
            if (!SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, DTMID, FrameProjectResources.DTMProxy071);
            }

            // No manager means no scan was ever requested, so there is nothing to cancel.
            if (_scanManager == null)
            {
                return false;
            }

            // A manager that exists but has no active scan makes the cancel an invalid operation.
            if (!_scanManager.IsScanActive)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionHardwareScanningIsNotActive);
            }

            var success = _scanManager.CancelScanHardware();

            // The busy flag is reset only when the cancel succeeded.
            if (success)
            {
                _scanManager.Fdt1DtmContainer.SetDtmBusyState(false);
            }

            return success;
        }

        #region Internal Methods

        internal void Initialize(
            Fdt1DtmContainer dtmContainer,
            string dtmId,
            DtmList dtmList,
            DtmTopology topology)
        {
            // The container is stored first because the holder, the event registration and the log
            // call below all go through it.
            this.Fdt1DtmContainer = dtmContainer;
            _containerHolder = new ReferenceHolder(this.Fdt1DtmContainer.ClientReferences, this, "Initialize");

            this.DTMID = dtmId;

            _dtmList = dtmList;
            _topology = topology;

            // Subscribes to container events; Dispose(true) unsubscribes from the same Events
            // object.
            RegisterForDtmContainerEvents(Fdt1DtmContainer.Events);

            LogDtmEvent(LogEventTypeEnum.intern, RuntimeFrameResources.InitializeDtmProxy);
        }

        #endregion

        #region Protected Methods

        protected virtual void Dispose(bool disposing)
        {
            // Finalizer path: only references are dropped; owned proxies and the container are not
            // touched, since other finalizable objects may already be finalized.
            if (!disposing)
            {
                _commChannelProxies = null;
                _processChannelProxies = null;
                _moduleProxies = null;
                Fdt1DtmContainer = null;
            }
            else
            {
                try
                {
                    if (_commChannelProxies != null)
                    {
                        CommChannelProxyCollection commChannelProxies = _commChannelProxies;
                        // Each cached comm-channel proxy is disposed, then the collection is
                        // cleared and the field reset to null.
                        for (int i = 0, n = commChannelProxies.Count(); i < n; i++)
                        {
                            ((Fdt1CommChannelProxy)commChannelProxies[i]).Dispose();
                        }
                        _commChannelProxies.Clear();
                        _commChannelProxies = null;
                    }

                    if (_processChannelProxies != null)
                    {
                        ProcessChannelProxyCollection processChannelProxies = _processChannelProxies;
                        for (int i = 0, n = processChannelProxies.Count(); i < n; i++)
                        {
                            ((ProcessChannelProxy)processChannelProxies[i]).Dispose();
                        }
                        _processChannelProxies.Clear();
                        _processChannelProxies = null;
                    }

                    if (_moduleProxies != null)
                    {
                        // Only Fdt1DtmModuleProxy instances get InternalDispose; internal module
                        // proxies in the same collection are just dropped with the clear.
                        for (int i = 0, n = _moduleProxies.Count(); i < n; i++)
                        {
                            var moduleProxy = (IModuleProxy)_moduleProxies[i];
                            if (moduleProxy is Fdt1DtmModuleProxy)
                            {
                                ((Fdt1DtmModuleProxy)moduleProxy).InternalDispose();
                            }
                        }
                        _moduleProxies.Clear();
                        _moduleProxies = null;
                    }

                    // Events are unregistered while the container is still referenced.
                    if (Fdt1DtmContainer != null)
                    {
                        UnregisterFromDtmContainerEvents(Fdt1DtmContainer.Events);
                    }

                    if (Fdt1DtmContainer != null)
                    {
                        // The holder is disposed and the disposal logged before the container
                        // reference is cleared, because LogDtmEvent goes through the container.
                        _containerHolder.Dispose();
                        LogDtmEvent(LogEventTypeEnum.intern, RuntimeFrameResources.DisposingDtmProxy);
                        Fdt1DtmContainer = null;
                    }

                    // Listeners are told about the disposal last, after all owned proxies are
                    // gone.
                    Events.OnDisposed(this);
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy001, ex);
                }
            }
        }

        protected virtual Fdt1DtmModuleProxy CreateDtmModuleProxyCore()
        {
            // Being virtual, a derived class can return its own Fdt1DtmModuleProxy subtype for
            // module DTMs.
            return new Fdt1DtmModuleProxy(this);
        }

        protected DtmProxyCollection CreateBtmProxyCollection()
        {
            LogDtmEvent(LogEventTypeEnum.intern, FrameProjectResources.DTMProxy058);

            var btmProxies = new DtmProxyCollection();

            var allNodes = _topology.AllNodes;
            ITopologyNode ownNode = null;

            // A DTM missing from the topology yields an empty collection rather than an error.
            if (allNodes.Contains(DTMID))
            {
                ownNode = allNodes[DTMID];
            }
            if (ownNode != null)
            {
                var childNodes = ownNode.ChildNodes;

                var ownListItem = (Fdt1DtmListItem)_dtmList[DTMID];
                // The own list item's container manager loads each child DTM.
                var containerManager = ownListItem.ContainerManager;
                foreach (ITopologyNode childNode in childNodes)
                {
                    var listItem = (Fdt1DtmListItem)_dtmList[childNode.NodeID];
                    // Only children whose type info says block become block proxies; other
                    // children are ignored here.
                    if (listItem.DTMTypeInfo.DTMType == DtmCategory.block)
                    {
                        // The loading holder lives only until the new proxy is initialised; the
                        // proxy keeps its own holder on the container, created in Initialize.
                        using (var holder = containerManager.LoadDtm(listItem.DTMID))
                        {
                            // The new proxy gets this proxy as its BaseAspects and is initialised
                            // with the list's own topology.
                            var blockProxy = new Fdt1DtmProxy(this);
                            blockProxy.Initialize((Fdt1DtmContainer)holder.DtmContainer, listItem.DTMID, _dtmList, _dtmList.Topology);
                            btmProxies.Add(listItem.DTMID, blockProxy);
                        }
                    }
                }
            }

            var msg = string.Format(
                CultureInfo.InvariantCulture,
                FrameProjectResources.DTMProxy059,
                btmProxies.Count());
            LogDtmEvent(LogEventTypeEnum.intern, msg);

            return btmProxies;
        }

        protected ModuleProxyCollection CreateModuleProxyCollection()
        {
            LogDtmEvent(LogEventTypeEnum.intern, FrameProjectResources.DTMProxy040);

            var moduleProxyCollection = new ModuleProxyCollection();

            // Internal modules from the parameter XML are added before module DTMs from the
            // topology; both are keyed by ID in the same collection.
            FillModuleProxyCollectionWithProxiesForInternalDtmModules(moduleProxyCollection);
            FillModuleProxyCollectionWithProxiesForModuleDtms(moduleProxyCollection);

            var msg = string.Format(
                CultureInfo.InvariantCulture,
                FrameProjectResources.DTMProxy041,
                moduleProxyCollection.Count());
            LogDtmEvent(LogEventTypeEnum.intern, msg);

            return moduleProxyCollection;
        }

        protected IFdtChannelCollection GetChannelCollection(IDtmChannel dtmChannel)
        {
            LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDtmChannelGetChannelsCall);

            IFdtChannelCollection channelCollection;
            try
            {
                // Any exception from the DTM's GetChannels means channel access is reported as
                // unsupported.
                channelCollection = dtmChannel.GetChannels();
            }
            catch (Exception ex)
            {
                throw new DTMFunctionNotSupportedException(this, Fdt1DtmContainer.DtmId, FrameProjectResources.DTMProxy050, ex);
            }

            if (channelCollection == null)
            {
                // If the FDT 1.2.X device DTM channel implementation provide the IDtmChannel.GetChannels()
                // method it is required that the 'C:\Users\Public\Documents\FDT\FDT 1.2.1 DTMs\Channels' folder
                // is present otherwise this method will return null reference.
                // Also there is the special case when no channels are present for the device DTM (e.g. device DTM only supports USBCOM)
                // then the GetChannels() method returns an empty string reference.
                // This special case will not be handled as an error.
                string[] additionalChannelInfors;
                // A null channel collection is tolerated only when the parameter XML lists no
                // channels, in which case null is returned; otherwise the missing collection is an
                // error.
                var channelIds = GetChannelIdsFromParameterXml(out additionalChannelInfors);
                if (channelIds.Length != 0)
                {
                    throw new DTMFunctionNotSupportedException(this, Fdt1DtmContainer.DtmId, FrameProjectResources.DTMProxy051);
                }
            }

            return channelCollection;
        }

        /// <summary>
        /// Implementation of IDTMProxy.GetCommChannelByChannelId.
        /// </summary>
        public ICommChannelProxy GetCommChannelByChannelId(string channelId)
        {
            LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy074);

            string message;
            // A DTM without IDtmChannel has no channels, so null is returned after logging instead
            // of throwing.
            var dtmChannel = Fdt1DtmContainer.Fdt12XDtmObject as IDtmChannel;
            if (dtmChannel == null)
            {
                LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy048);
                message = string.Format(
                    CultureInfo.InvariantCulture,
                    RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                    channelId,
                    "failed");
                LogDtmEvent(LogEventTypeEnum.info, message);
                return null;
            }

            IFdtChannelCollection channelCollection = null;
            var channelInfo = string.Empty;
            ICommChannelProxy commChannel;
            try
            {
                string[] additionalChannelInfors;
                // Channel IDs and additional infos come back as parallel arrays; the info at the
                // index of the requested ID is used, the last match winning if an ID repeats.
                var channelIds = GetChannelIdsFromParameterXml(out additionalChannelInfors);

                for (int i = 0; i < channelIds.Length; i++)
                {
                    if (string.Equals(channelIds[i], channelId))
                    {
                        channelInfo = additionalChannelInfors[i];
                    }
                }

                channelCollection = GetChannelCollection(dtmChannel);

                // A channel ID the collection does not resolve ends with null after logging.
                var fdtChannel = GetFdtChannel(channelCollection, channelId);
                if (fdtChannel == null)
                {
                    message = string.Format(
                        CultureInfo.InvariantCulture,
                        RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                        channelId,
                        "failed");
                    LogDtmEvent(LogEventTypeEnum.info, message);
                    return null;
                }

                // Only channels that implement IFdtCommunication can back a comm-channel proxy;
                // the rejected COM object is released before returning null.
                var fdtCommunication = fdtChannel as IFdtCommunication;
                if (fdtCommunication == null)
                {
                    ComObjectHelper.ReleaseComObject(fdtChannel);
                    message = string.Format(
                        CultureInfo.InvariantCulture,
                        RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                        channelId,
                        "failed");
                    LogDtmEvent(LogEventTypeEnum.info, message);
                    return null;
                }

                // A channel qualifies if its additional info marks it as a Communication type or
                // if it is a sub-topology channel; otherwise it is released and null returned.
                var type = Fdt1ChannelProxyBase.GetTypes(channelInfo);
                var isNoCommChannel = !Fdt1ChannelProxyBase.IsType(type, ChannelTypes.Communication) && !(fdtChannel is IFdtChannelSubTopology);
                if (isNoCommChannel)
                {
                    ComObjectHelper.ReleaseComObject(fdtChannel);
                    message = string.Format(
                        CultureInfo.InvariantCulture,
                        RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                        channelId,
                        "failed");
                    LogDtmEvent(LogEventTypeEnum.info, message);
                    return null;
                }

                // The proxy keeps the communication interface, the ID and the additional info;
                // this proxy is passed as both owner arguments.
                commChannel = new Fdt1CommChannelProxy(this, fdtCommunication, channelId, channelInfo, this);
            }
            catch
            {
                // Failures are logged and rethrown unchanged; the finally releases the channel
                // collection on every path, including the early null returns.
                message = string.Format(
                    CultureInfo.InvariantCulture,
                    RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                    channelId,
                    "failed");
                LogDtmEvent(LogEventTypeEnum.exception, message);
                throw;
            }
            finally
            {
                ComObjectHelper.ReleaseComObject(channelCollection);
            }

            message = string.Format(
                CultureInfo.InvariantCulture,
                RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                channelId,
                "successfully");
            LogDtmEvent(LogEventTypeEnum.info, message);

            return commChannel;
        }

        /// <summary>
        /// This will only work with DTMs of type FDT1.2x.
        /// </summary>
        protected CommChannelProxyCollection CreateCommChannelProxyCollection()
        {
            var commChannelProxies = new CommChannelProxyCollection();

            // Logs the start of building, then returns an empty collection for a DTM without
            // IDtmChannel.
            LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy042);

            var dtmChannel = Fdt1DtmContainer.Fdt12XDtmObject as IDtmChannel;
            if (dtmChannel == null)
            {
                LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy048);
                var message = string.Format(
                    CultureInfo.InvariantCulture,
                    RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels,
                    commChannelProxies.Count());
                LogDtmEvent(LogEventTypeEnum.info, message);
                return commChannelProxies;
            }

            IFdtChannelCollection channelCollection = null;
            try
            {
                string[] additionalChannelInfors;
                // The IDs from the parameter XML decide which channels are looked up and in which
                // order; a channel the collection does not return is skipped.
                var channelIds = GetChannelIdsFromParameterXml(out additionalChannelInfors);

                channelCollection = GetChannelCollection(dtmChannel);

                for (int i = 0; i < channelIds.Length; i++)
                {
                    var channelId = channelIds[i];
                    var fdtChannel = GetFdtChannel(channelCollection, channelId);
                    if (fdtChannel != null)
                    {
                        var ci = additionalChannelInfors[i];

                        // Channels without IFdtCommunication are released and skipped here;
                        // CreateProcessChannelProxies may still take them.
                        var fdtCommunication = fdtChannel as IFdtCommunication;
                        if (fdtCommunication == null)
                        {
                            ComObjectHelper.ReleaseComObject(fdtChannel);
                            continue;
                        }

                        var type = Fdt1ChannelProxyBase.GetTypes(ci);
                        var isCommChannelType = Fdt1ChannelProxyBase.IsType(type, ChannelTypes.Communication);
                        var isSubTopology = fdtChannel is IFdtChannelSubTopology;
                        // A channel that is neither typed Communication nor a sub-topology is
                        // released and not wrapped.
                        if (!isCommChannelType && !isSubTopology)
                        {
                            ComObjectHelper.ReleaseComObject(fdtChannel);
                            continue;
                        }

                        // Proxies are keyed by their ChannelID; a duplicate key is logged as an
                        // error and the proxy is not added, but the channel type is still set
                        // below.
                        var commChannel = new Fdt1CommChannelProxy(this, fdtCommunication, channelId, ci, this);
                        try
                        {
                            commChannelProxies.Add(((ICommChannelProxy)commChannel).ChannelID, commChannel);
                        }
                        catch
                        {
                            string msg = FrameProjectResources.DTMProxy009 + ((ICommChannelProxy)commChannel).ChannelID;
                            LogEvent(LogEventTypeEnum.error, msg);
                        }

                        // In case of FDT 1.2x device DTM the type of this channel proxy has been defined within additional channel info - it overrides the channel type from 'ChannelTypeEnum'.
                        if (type != 0)
                        {
                            commChannel.ChannelType = type;
                        }
                    }
                }
            }
            catch
            {
                // Unlike the process-channel builder, an exception here is logged and rethrown, so
                // the CommChannels getter wraps it.
                LogDtmEvent(LogEventTypeEnum.exception, FrameProjectResources.DTMProxy055);
                throw;
            }
            finally
            {
                // The channel collection COM object is released on every path.
                ComObjectHelper.ReleaseComObject(channelCollection);
            }

            var msgg = string.Format(
                CultureInfo.InvariantCulture,
                RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels,
                commChannelProxies.Count());
            LogDtmEvent(LogEventTypeEnum.info, msgg);

            return commChannelProxies;
        }

        /// <summary>
        /// Creates process channel proxies from a FDT1.2x DTM.
        /// </summary>
        protected ProcessChannelProxyCollection CreateProcessChannelProxies()
        {
            var processChannelProxies = new ProcessChannelProxyCollection();

            // Logs the start of building, then returns an empty collection for a DTM without
            // IDtmChannel.
            LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy044);

            var dtmChannel = Fdt1DtmContainer.Fdt12XDtmObject as IDtmChannel;
            if (dtmChannel == null)
            {
                LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy048);
                var message = string.Format(
                    CultureInfo.InvariantCulture,
                    FrameProjectResources.DTMProxy045,
                    processChannelProxies.Count());
                LogDtmEvent(LogEventTypeEnum.info, message);
                return processChannelProxies;
            }

            IFdtChannelCollection channelCollection = null;
            try
            {
                string[] additionalChannelInfors;
                var channelIds = GetChannelIdsFromParameterXml(out additionalChannelInfors);

                channelCollection = GetChannelCollection(dtmChannel);

                for (int i = 0; i < channelIds.Length; i++)
                {
                    var channelId = channelIds[i];
                    var fdtChannel = GetFdtChannel(channelCollection, channelId);
                    if (fdtChannel != null)
                    {
                        var ci = additionalChannelInfors[i];
                        var type = Fdt1ChannelProxyBase.GetTypes(ci);
                        var isProcessValue = Fdt1ChannelProxyBase.IsType(type, ChannelTypes.ProcessValue);
                        var isNotFdtCommunication = !(fdtChannel is IFdtCommunication);

                        // A channel becomes a process-channel proxy when its additional info marks
                        // it as ProcessValue or when it lacks IFdtCommunication; other channels
                        // are released.
                        if (isProcessValue || isNotFdtCommunication)
                        {
                            // The process-channel proxy is given the container and the raw channel
                            // object directly.
                            var processChannelProxy = new ProcessChannelProxy(Fdt1DtmContainer, fdtChannel, channelId, ci, this);
                            try
                            {
                                // Keyed by ChannelID; a duplicate key is logged as an error and
                                // the proxy is left out, while its type is still set below.
                                processChannelProxies.Add(processChannelProxy.ChannelID, processChannelProxy);
                            }
                            catch
                            {
                                string msg = FrameProjectResources.DTMProxy009 + processChannelProxy.ChannelID;
                                LogEvent(LogEventTypeEnum.error, msg);
                            }

                            // In case of FDT 1.2x device DTM the type of this channel proxy has been defined within additional channel info - it overrides the channel type from 'ChannelTypeEnum'.
                            if (type != 0)
                            {
                                processChannelProxy.ChannelType = type;
                            }
                        }
                        else
                        {
                            ComObjectHelper.ReleaseComObject(fdtChannel);
                        }
              
                    }
                }
            }
            catch
            {
                // Failures are logged only; the proxies added before the failure are returned.
                LogDtmEvent(LogEventTypeEnum.exception, FrameProjectResources.DTMProxy056);
            }
            finally
            {
                ComObjectHelper.ReleaseComObject(channelCollection);
            }

            var msgg = string.Format(
                CultureInfo.InvariantCulture,
                FrameProjectResources.DTMProxy045,
                processChannelProxies.Count());
            LogDtmEvent(LogEventTypeEnum.info, msgg);

            return processChannelProxies;
        }

        protected string[] GetChannelIdsFromParameterXml(out string[] additionalChannelInfos)
        {
            // Reads the channel list from the container's current parameter XML on every call;
            // XmlFunctions fills the parallel info array through the out argument.
            var result = XmlFunctions.GetChannelIdsFromParameterXml(Fdt1DtmContainer.DtmParameterXml, out additionalChannelInfos);

            return result;
        }

        protected DeviceStatusEnum GetDeviceStatusFromXml(string xml)
        {
            XmlNamespaceManager visitor;
            // The reply is validated into a document plus a namespace manager, to which the
            // DTMDeviceStatusSchema prefixes are then added.
            XmlDocument deviceStatuses = FDTValidator.ValidateXmlDataDocument(xml, out visitor);
            visitor.AddNamespace("ns", @"x-schema:DTMDeviceStatusSchema.xml");
            visitor.AddNamespace("fdt", @"x-schema:FDTDataTypesSchema.xml");
            var statusNode = deviceStatuses.SelectSingleNode(@"//ns:DtmDeviceStatus/@fdt:statusFlag", visitor);
            var statusFlag = statusNode.Value;
            // Known flags map to their enum values and any other value gives notSupported.
            // Example: statusFlag="warning" yields DeviceStatusEnum.warning.
            switch (statusFlag)
            {
                case "ok":
                    return DeviceStatusEnum.ok;
                case "warning":
                    return DeviceStatusEnum.warning;
                case "error":
                    return DeviceStatusEnum.error;
                case "invalid":
                    return DeviceStatusEnum.invalid;
                default:
                    return DeviceStatusEnum.notSupported;
            }
        }

        /// <summary>
        /// This method is called every time a DtmParameter has changed. The event is raised in deferred mode.
        /// </summary>
        protected override void OnDtmParameterChanged(object sender, string dtmId)
        {
            // Channel infos are dropped only while no comm-channel proxies exist, so the next read
            // rebuilds them from the new parameters; once proxies exist, the cached infos are
            // kept.
            if (_commChannelInfos != null && null == _commChannelProxies)
            {
                _commChannelInfos = null;
            }

            // The base class handling runs after the cache decision, whatever it was.
            base.OnDtmParameterChanged(sender, dtmId);
        }

        #endregion

        #region Private Methods

        private static XmlNamespaceManager CreateNamespaceManager(XmlNameTable nameTable)
        {
            // Namespace prefixes for DTMDeviceListSchema replies, used by
            // InspectResponseForErrors.
            var visitor = new XmlNamespaceManager(nameTable);
            visitor.AddNamespace("ns", @"x-schema:DTMDeviceListSchema.xml");
            visitor.AddNamespace("fdt", @"x-schema:FDTDataTypesSchema.xml");
            return visitor;
        }

        private static string CreateDtmDeviceListXml(BusAddress busAddress, bool showUserInterface, string childId)
        {
            // display bus address specified per dtm
            // <?xml version="1.0"?>
            // <FDT xmlns="x-schema:DTMDeviceListSchema.xml" xmlns:fdt="x-schema:FDTDataTypesSchema.xml">
            //    <DeviceList showUserInterface="noUserInterface">
            //        <Device fdt:systemTag="DTM_00001">
            //            <BusAddressList>
            //                <BusAddress fdt:busAddress="PROTID_00000001:8"/>
            //            </BusAddressList>
            //        </Device>
            //    </DeviceList>
            // </FDT>

            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlWriter = new XmlTextWriter(stringWriter);

            // The declaration is written raw, so it carries no encoding attribute.
            xmlWriter.WriteRaw("<?xml version=\"1.0\"?>");
            xmlWriter.WriteStartElement("FDT");
            // Declares the default namespace and the fdt prefix on the FDT root element.
            xmlWriter.WriteAttributeString("xmlns", null, null, @"x-schema:DTMDeviceListSchema.xml");
            xmlWriter.WriteAttributeString("xmlns", "fdt", null, @"x-schema:FDTDataTypesSchema.xml");
            xmlWriter.WriteStartElement("DeviceList");
            if (showUserInterface)
            {
                xmlWriter.WriteAttributeString("showUserInterface", "openUserInterface");
            }
            else
            {
                xmlWriter.WriteAttributeString("showUserInterface", "noUserInterface");
            }
            xmlWriter.WriteStartElement("Device");
            xmlWriter.WriteAttributeString("fdt:systemTag", childId);
            xmlWriter.WriteStartElement("BusAddressList");
            xmlWriter.WriteStartElement("BusAddress");
            xmlWriter.WriteAttributeString("fdt:busAddress", busAddress.BusAddressString);
            // Five end calls close BusAddress, BusAddressList, Device, DeviceList and FDT in that
            // order.
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            // Closing the writer flushes it into the StringWriter before the text is read.
            xmlWriter.Close();

            return stringWriter.ToString();
        }

        /// <summary>
        /// Create DtmDeviceList XML to assign a bus address to the dtm.
        /// </summary>
        /// <param name="busAddresses">Collection of bus addresses to configure.</param>
        /// <returns>XML that can be sent to IFdtChannelSubTopology.SetChildrenAdresses</returns>
        private static string CreateDtmDeviceListXml(ChildBusAddress[] busAddresses, ChildBusAddress.ShowUserInterfaceEnum showUserInterface)
        {
            // SetChildrenAdresses(devListXml)
            // name="DtmDeviceListSchema.xml" version="1.2"
            // showUserInterface=[noUserInterface|openUserInterface] default: noUserInterface
            //
            // <FDT xmlns="x-schema:DTMDeviceListSchema.xml" xmlns:fdt="x-schema:FDTDataTypesSchema.xml">
            //    <DeviceList showUserInterface="noUserInterface">
            //        <Device fdt:systemTag="DTM_00001">
            //            <BusAddressList>
            //                <BusAddress fdt:busAddress="PROTID_00000001:8"/>
            //            </BusAddressList>
            //        </Device>
            //    </DeviceList>
            // </FDT>

            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlWriter = new XmlTextWriter(stringWriter);

            xmlWriter.WriteRaw("<?xml version=\"1.0\"?>");
            xmlWriter.WriteStartElement("FDT");
            xmlWriter.WriteAttributeString("xmlns", null, null, @"x-schema:DTMDeviceListSchema.xml");
            xmlWriter.WriteAttributeString("xmlns", "fdt", null, @"x-schema:FDTDataTypesSchema.xml");

            xmlWriter.WriteStartElement("DeviceList");
            // The enum value is mapped to the schema values openUserInterface or noUserInterface.
            xmlWriter.WriteAttributeString("showUserInterface", showUserInterface == ChildBusAddress.ShowUserInterfaceEnum.showUserInterface ? "openUserInterface" : "noUserInterface");

            // One Device element per address, tagged with the child DTM ID; null entries were
            // already filtered out by SetChildBusAddresses.
            for (int i = 0; i < busAddresses.Length; i++)
            {
                xmlWriter.WriteStartElement("Device");
                xmlWriter.WriteAttributeString("fdt:systemTag", busAddresses[i].DTMID);
                xmlWriter.WriteStartElement("BusAddressList");
                xmlWriter.WriteStartElement("BusAddress");
                xmlWriter.WriteAttributeString("fdt:busAddress", busAddresses[i].BusAddressString);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
            }
            // Two end calls close DeviceList and FDT after the loop.
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.Close();

            return stringWriter.ToString();
        }

        /// <summary>
        /// Save report xml content into a xhtml file.
        /// </summary>
        /// <param name="savePath">Path specified to save xhtml file.</param>
        /// <param name="xmlContent">Transformed xml content.</param>
        /// <param name="fileName">Name of page to be visited as a function link.</param>
        /// <returns>Xml node of report page as function link.</returns>
        private static XmlNode CreatePageWithPrivateStyleSheet(string savePath, string xmlContent, string fileName)
        {
            // The page is written first; the returned link element belongs to a new document and
            // is not attached to it.
            SavePage(savePath, xmlContent);

            XmlDocument xmlDoc = new XmlDocument();
            XmlElement reportFunctionLink = xmlDoc.CreateElement("FunctionLink");
            reportFunctionLink.SetAttribute("name", FrameProjectResources.ClickHere);
            reportFunctionLink.SetAttribute("file", fileName);
            return reportFunctionLink;
        }

        /// <summary>
        /// Write transfromed xml content to a specified xhtml file.
        /// </summary>
        /// <param name="savePath">File path to save xhtml file.</param>
        /// <param name="xmlContent">Transformed xml content.</param>
        private static void SavePage(string savePath, string xmlContent)
        {
            // Creates the target directory, which does nothing if it exists, then writes the file,
            // replacing any previous one.
            var directory = new DirectoryInfo(System.IO.Path.GetDirectoryName(savePath));
            directory.Create();
            System.IO.File.WriteAllText(savePath, xmlContent);
        }

        private void ExecuteFunction(string functionId)
        {
            ExecuteFunction(functionId, false);
        }

        #region CommChannel proxy list

        private ReadOnlyCollection<CommChannelInfo> BuildCommChannelInfos()
        {
            // Copies the container's infos into a new list so the returned read-only wrapper is
            // independent of the container's collection; the info objects are shared and updated
            // in place.
            var list = new List<CommChannelInfo>(Fdt1DtmContainer.CommChannelInfos);
            // Only infos with no protocol list, null or empty, are completed from the live channel
            // proxies.
            var channelsWithoutSupportedProtocols = list.Where(ci => ci.SupportedProtocols == null || ci.SupportedProtocols.Count == 0);
            foreach (var channelInfo in channelsWithoutSupportedProtocols)
            {
                UpdateSupportedProtocolsFromChannel(channelInfo);
            }
            return list.AsReadOnly();
        }

        private void UpdateSupportedProtocolsFromChannel(CommChannelInfo channelInfo)
        {
            try
            {
                // Reading CommChannels here builds the comm-channel proxies if they do not exist
                // yet; a missing channel or any other failure is logged as a warning and the info
                // is left unchanged.
                var communicationChannel = CommChannels[channelInfo.Id];
                var supportedProtocols = new FdtList<BusCategory>();
                supportedProtocols.AddRange(communicationChannel.SupportedProtocols);
                channelInfo.SupportedProtocols = supportedProtocols;
            }
            catch (Exception e)
            {
                var message = string.Format("Try to get supported prococols for channel [{0}] failed: {1}", channelInfo.Id, e.Message);
                LogEvent(LogEventTypeEnum.warning, message);
            }
        }
        #endregion

        #region module proxy list

        private void FillModuleProxyCollectionWithProxiesForModuleDtms(ModuleProxyCollection moduleProxyCollection)
        {
            var allNodes = _topology.AllNodes;
            ITopologyNode ownNode = null;

            if (allNodes.Contains(DTMID))
            {
                ownNode = allNodes[DTMID];
            }
            // A DTM missing from the topology contributes no module DTMs.
            if (ownNode == null)
            {
                return;
            }
            var childNodes = ownNode.ChildNodes;

            var ownTlsListItem = (Fdt1DtmListItem)_dtmList[DTMID];
            var containerManager = ownTlsListItem.ContainerManager;
            foreach (ITopologyNode childNode in childNodes)
            {
                var listItem = (Fdt1DtmListItem)_dtmList[childNode.NodeID];
                // Module DTMs are topology children whose type info says module; each gets a proxy
                // from CreateDtmModuleProxyCore, loaded and initialised like the block proxies.
                if (listItem.DTMTypeInfo.DTMType == DtmCategory.module)
                {
                    using (var holder = containerManager.LoadDtm(listItem.DTMID))
                    {
                        var moduleProxy = CreateDtmModuleProxyCore();
                        moduleProxy.Initialize((Fdt1DtmContainer)holder.DtmContainer, listItem.DTMID, _dtmList, _dtmList.Topology);
                        moduleProxyCollection.Add(listItem.DTMID, moduleProxy);
                    }
                }
            }
        }

        private void FillModuleProxyCollectionWithProxiesForInternalDtmModules(ModuleProxyCollection moduleProxyCollection)
        {
            string dtmParameterXml = Fdt1DtmContainer.DtmParameterXml;
            // The parameter XML is loaded without an XML resolver.
            var parameterDocument = new XmlDocument { XmlResolver = null };
            XmlNamespaceManager visitor = new XmlNamespaceManager(parameterDocument.NameTable);

            visitor.AddNamespace("ns", @"x-schema:DTMParameterSchema.xml");
            visitor.AddNamespace("fdt", @"x-schema:FDTDataTypesSchema.xml");

            parameterDocument.LoadXml(dtmParameterXml);
            // Every Module element anywhere in the parameter XML becomes an internal module proxy.
            var moduleNodesList = parameterDocument.SelectNodes(@"//ns:Module", visitor);
            if (moduleNodesList == null || moduleNodesList.Count == 0)
            {
                return;
            }

            foreach (XmlNode moduleNode in moduleNodesList)
            {
                var element = moduleNode as XmlElement;
                if (element == null)
                {
                    continue;
                }

                // GetAttribute returns an empty string when moduleId is missing, so such a module
                // is keyed by the empty string.
                var moduleId = element.GetAttribute("moduleId");

                var moduleProxy = new InternalModuleProxy(this, moduleId, this);
                try
                {
                    // A duplicate module ID is logged as an error and that proxy is not added.
                    moduleProxyCollection.Add(moduleId, moduleProxy);
                }
                catch
                {
                    string msg = FrameProjectResources.DTMProxy008 + moduleId;
                    LogEvent(LogEventTypeEnum.error, msg);
                }
            }
        }

        #endregion

        private void InspectResponseForErrors(string response)
        {
            var errorList = new List<DTMAddressSettingException.AddressSettingErrorInfo>();

            var deviceListsDocument = new XmlDocument { XmlResolver = null };

            XmlNamespaceManager visitor = CreateNamespaceManager(deviceListsDocument.NameTable);

            deviceListsDocument.LoadXml(response);

            var deviceList = deviceListsDocument.SelectSingleNode(@"//ns:FDT/ns:DeviceList", visitor);
            // A DeviceList without errorInfo is taken as ok, and ok means the method returns
            // without throwing.
            var errorInfo = "ok";
            var errorInfoAttribute = deviceList.SelectSingleNode(@"@errorInfo");
            if (errorInfoAttribute != null)
            {
                errorInfo = errorInfoAttribute.Value;
            }
            if (errorInfo.Equals("ok"))
            {
                return;
            }
            var errorReason = string.Empty;
            var errorReasonAttribute = deviceList.SelectSingleNode(@"@errorDescription");
            if (errorReasonAttribute != null)
            {
                errorReason = errorReasonAttribute.Value;
            }

            // Collects an entry for each Device whose errorInfo is present and not ok; Devices
            // without errorInfo are skipped.
            var deviceNodes = deviceListsDocument.SelectNodes(@"//ns:FDT/ns:DeviceList/ns:Device", visitor);
            if (deviceNodes != null && deviceNodes.Count > 0)
            {
                foreach (XmlNode deviceNode in deviceNodes)
                {
                    var deviceErrorInfo = deviceNode.Attributes["errorInfo"];

                    if (deviceErrorInfo != null
                        && deviceErrorInfo.Value != "ok")
                    {
                        var deviceErrorReason = string.Empty;
                        var deviceErrorReasonAttribute = deviceNode.Attributes["errorDescription"];

                        if (deviceErrorReasonAttribute != null)
                        {
                            deviceErrorReason = deviceErrorReasonAttribute.Value;
                        }
                        // The child ID is read from the device's fdt:systemTag attribute, matching
                        // the systemTag sent in the request.
                        var childId = deviceNode.Attributes["fdt:systemTag"].Value;

                        var errorinfo = new DTMAddressSettingException.AddressSettingErrorInfo(deviceErrorInfo.Value, deviceErrorReason, childId);
                        errorList.Add(errorinfo);
                    }
                }
            }
            var errorsArray = errorList.ToArray();
            // Once the list-level errorInfo is not ok, an exception is always thrown, even if no
            // device carries an error. Example: DeviceList errorInfo="error" with devices D1 ok
            // and D2 in error gives one entry, for D2, and the list-level errorDescription as
            // message.
            throw new DTMAddressSettingException(this, DTMID, errorReason, errorsArray);
        }

        private bool DoesCorrespondingReportExist(int reportId)
        {
            // Groups are flattened recursively, so a report nested at any depth counts.
            var reportList = new List<Fdt.Dtm.Reporting.ExecutableReport>();
            foreach (var reportItem in AvailableReports.AvailableReports)
            {
                GetAvailableExecutableReports(reportItem, reportList);
            }

            return reportList.Exists(item => item.ReportId == reportId);
        }

        private void GetAvailableExecutableReports(Fdt.Dtm.Reporting.ReportItem reportItem, IList<Fdt.Dtm.Reporting.ExecutableReport> result)
        {
            // Executable reports are leaves, groups recurse into their items, and any other item
            // kind is ignored.
            var executableReport = reportItem as Fdt.Dtm.Reporting.ExecutableReport;
            if (executableReport != null)
            {
                result.Add(executableReport);
                return;
            }

            var reportGroup = reportItem as Fdt.Dtm.Reporting.ReportGroup;
            if (reportGroup != null)
            {
                foreach (var item in reportGroup.ReportItems)
                {
                    GetAvailableExecutableReports(item, result);
                }
            }
        }

        private XmlNode ExtractDocumentVariables(string functionXml, out bool hasPrivateStyleSheet)
        {
            // The documentation is loaded without an XML resolver.
            var asDtmConformStream = new XmlDocument { XmlResolver = null };

            try
            {
                asDtmConformStream.LoadXml(functionXml);
                
                XmlNamespaceManager visitor = new XmlNamespaceManager(asDtmConformStream.NameTable);
                visitor.AddNamespace("ns", @"x-schema:DTMDocumentationSchema.xml");
                visitor.AddNamespace("fdt", @"x-schema:FDTDataTypesSchema.xml");
                visitor.AddNamespace("dtmi", @"x-schema:DTMInformationSchema.xml");

                hasPrivateStyleSheet = false;
                XmlNode documentVariables = null;
                var privateStyle = asDtmConformStream.SelectSingleNode(@"//ns:DTMStyleForCompleteDocument", visitor);
                if (privateStyle != null)
                {
                    var privateStyleElements = privateStyle.InnerXml;
                    // A private stylesheet counts only when the style element's inner XML is
                    // longer than 10 characters; an empty or near-empty element does not.
                    hasPrivateStyleSheet = privateStyleElements.Length > 10;
                }

                documentVariables = asDtmConformStream.SelectSingleNode(@"//ns:DocumentVariables", visitor);
                if (documentVariables != null && documentVariables.ParentNode != null)
                {
                    // remove "DocumentVariables" from document
                    // but hold on to it in the external variable "documentVariables"
                    documentVariables = documentVariables.ParentNode.RemoveChild(documentVariables);
                }

                return documentVariables;
            }
            catch (XmlException)
            {
                // Documentation that is not well-formed XML yields no variables and no private
                // stylesheet, so GetReport transforms the whole string.
                hasPrivateStyleSheet = false;
                return null;
            }
        }

        private string GetReport(int reportId, Uri directoryPath, XslTransform transformer, bool usePrivateStyleSheet)
        {
            // The report ID is passed to the container as an invariant-culture string.
            string documentation = Fdt1DtmContainer.GetDocumentation(reportId.ToString(CultureInfo.InvariantCulture));

            bool hasPrivateStyleSheet;
            var documentVariables = ExtractDocumentVariables(documentation, out hasPrivateStyleSheet);

            // The private-stylesheet path applies only to the built-in-stylesheet overload; with a
            // caller's stylesheet the documentation's own style is ignored.
            if (hasPrivateStyleSheet && usePrivateStyleSheet)
            {
                try
                {
                    // In a 64-bit process with a surrogate controller the styling is done by the
                    // surrogate; otherwise MSXML is used in this process.
                    if (EnvironmentHelper.Is64BitProcess && Fdt1DtmContainer.SurrogateController != null)
                    {
                        documentation = Fdt1DtmContainer.SurrogateController.ApplyPrivateStyleSheet(documentation);
                    }
                    else
                    {
                        documentation = ApplyPrivateStyleSheet(documentation);
                    }
                }
                catch (Exception ex)
                {
                    throw new RuntimeFrameException(this, "The style sheet resource used for report is invalid.", ex);
                }

                // Example: reportId 3 and DTM ID D1 give Report3_D1.html; this path returns the
                // full save path, whereas the path below returns only the relative name.
                var fileName = "Report" + reportId + "_" + DTMID + ".html";
                var savePath = System.IO.Path.Combine(directoryPath.LocalPath, fileName);
                // Backslashes in the combined path are turned into the platform's directory
                // separator.
                savePath = savePath.Replace(@"\", System.IO.Path.DirectorySeparatorChar.ToString());
                CreatePageWithPrivateStyleSheet(savePath, documentation, fileName);

                return savePath;
            }
            var builder = new System.Text.StringBuilder();

            // When DocumentVariables was found, only that element is transformed; otherwise the
            // whole documentation string is.
            if (documentVariables != null)
            {
                documentation = documentVariables.OuterXml;
            }

            try
            {
                var transformableDocument = new XmlDocument { XmlResolver = null };
                transformableDocument.LoadXml(documentation);

                using (StringWriter sw = new StringWriter(builder, CultureInfo.InvariantCulture))
                {
                    transformer.Transform(transformableDocument.CreateNavigator(), null, sw, null);
                }
            }
            catch (XmlException ex)
            {
                // Malformed XML is only logged, so the file is still written with whatever the
                // builder holds, possibly nothing.
                LogEvent(LogEventTypeEnum.warning, "Error when transforming from FDT 1.2.x documentation: ", ex.Message);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, "Error when transforming from FDT 1.2.x documentation.", ex);
            }

            // Example: DTM ID D1 and reportId 3 give ReportD13.html, written into the directory
            // without creating it.
            string relativeFileName = "Report" + DTMID + reportId + ".html";
            string absoluteFileName = System.IO.Path.Combine(directoryPath.LocalPath, relativeFileName);

            var content = builder.ToString();

            // Only output of the built-in stylesheet is normalised to XHTML; output of a caller's
            // stylesheet is written as produced.
            if (usePrivateStyleSheet)
            {
                content = CreateValidXhtmlContent(builder.ToString());
            }

            try
            {
                System.IO.File.WriteAllText(absoluteFileName, content);
            }
            catch (Exception ex)
            {
                // A write failure is blamed on the directory argument.
                throw new ArgumentException("Write report to specified directory failed.", "directoryPath", ex);
            }

            return relativeFileName;
        }

        private string ApplyPrivateStyleSheet(string documentation)
        {
            // Apply private style sheet, defined inside of the XML document on top of the stylesheet.
            var documentationXml = new MSXML2.FreeThreadedDOMDocumentClass()
            {
                validateOnParse = false,
                async = false,
                resolveExternals = false
            };
            // The MSXML documents neither validate nor resolve externals, and SelectionNamespaces
            // binds the prefixes used by selectSingleNode.
            documentationXml.loadXML(documentation);
            documentationXml.setProperty(
                "SelectionNamespaces",
                "xmlns:ns='" + @"x-schema:DTMDocumentationSchema.xml" + "' " +
                "xmlns:fdt='" + @"x-schema:FDTDataTypesSchema.xml" + "' " +
                "xmlns:dtmi='" + @"x-schema:DTMInformationSchema.xml" + "'");

            var styleXml = documentationXml.selectSingleNode("//ns:DTMStyleForCompleteDocument") as MSXML2.IXMLDOMElement;
            MSXML2.IXMLDOMNode styleNode = null;
            if (styleXml != null)
            {
                // Scans the children of the style element for the first element node, skipping
                // text, comments and whitespace; that element is used as the stylesheet.
                var child = styleXml.firstChild;
                do
                {
                    if (child != null && child.nodeType == MSXML2.DOMNodeType.NODE_ELEMENT)
                    {
                        styleNode = child;
                    }
                    else if (child != null)
                    {
                        child = child.nextSibling;
                    }
                } while (child != null && styleNode == null);
            }

            if (styleNode != null)
            {
                var styleSheetXml = new MSXML2.FreeThreadedDOMDocumentClass()
                {
                    validateOnParse = false,
                    async = false,
                    resolveExternals = false
                };
                styleSheetXml.loadXML(styleNode.xml);

                // The style element is removed from the documentation before transforming, so the
                // stylesheet is not part of its own input.
                var parent = styleXml.parentNode;
                parent.removeChild(styleXml);

                var template = new MSXML2.XSLTemplateClass();
                template.stylesheet = styleSheetXml;
                var processor = template.createProcessor();
                processor.input = documentationXml;
                // MSXML writes the result into a COM stream, whose bytes are decoded as UTF-16.
                var output = new UComStream(0);
                processor.output = output;
                processor.transform();
                var buffer = output.ToArray();
                documentation = System.Text.Encoding.Unicode.GetString(buffer);
            }
            // Without a style element or an element child in it, the documentation is returned
            // unchanged.
            return documentation;
        }

        private static string CreateValidXhtmlContent(string transformedXmlString)
        {
            var encoding = "utf-8";
            // Empty input yields a complete empty XHTML page declaring utf-8.
            if (string.IsNullOrEmpty(transformedXmlString))
            {
                return "<?xml version='1.0' encoding='" + encoding + "'?>\r\n" +
                    "<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.0 Transitional//EN'\r\n" +
                    "'http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd'>\r\n" +
                    "<html xmlns='http://www.w3.org/1999/xhtml'>\r\n" +
                    "<head>\r\n  <meta http-equiv='Content-Type' content='text/html; charset=" + encoding + "' />\r\n" +
                    "  <title>DTM Documentation</title>\r\n</head>\r\n<body>\r\n</body>\r\n</html>";
            }

            // The encoding is taken only when the word encoding appears before the first >.
            // Example: a prolog with encoding="utf-16" gives utf-16, the text between the first
            // two double quotes after the word.
            if (transformedXmlString.Contains("encoding") &&
                transformedXmlString.IndexOf("encoding", StringComparison.Ordinal) < transformedXmlString.IndexOf(">", StringComparison.Ordinal))
            {
                var firstIndexOfQuote = transformedXmlString.IndexOf("\"", transformedXmlString.IndexOf("encoding", StringComparison.Ordinal), StringComparison.Ordinal);
                var secondIndexOfQuote = transformedXmlString.IndexOf("\"", firstIndexOfQuote + 1, StringComparison.Ordinal);
                var encodingString = transformedXmlString.Substring(firstIndexOfQuote + 1, secondIndexOfQuote - firstIndexOfQuote - 1);
                encoding = encodingString;
            }

            // Declarations of the XHTML, fdt and dtmd namespaces are removed from the text
            // wherever they occur.
            transformedXmlString = transformedXmlString.Replace(" xmlns=\"http://www.w3.org/1999/xhtml\"", string.Empty);
            transformedXmlString = transformedXmlString.Replace(" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"", string.Empty);
            transformedXmlString = transformedXmlString.Replace(" xmlns:dtmd=\"x-schema:DTMDocumentationSchema.xml\"", string.Empty);

            // validate result as XHTML
            if (!transformedXmlString.Contains("<body"))
            {
                // Each missing part is inserted right after the first >, normally the end of the
                // XML declaration, in the order body, head, html, so the final order is
                // declaration, doctype and html, head, body.
                transformedXmlString = transformedXmlString.Insert(transformedXmlString.IndexOf(">", StringComparison.Ordinal) + 1, "\r\n<body>");
                // Closing tags are appended at the end, body before html, so they nest in the
                // right order.
                transformedXmlString = transformedXmlString.Insert(transformedXmlString.Length, "\r\n</body>");
            }

            if (!transformedXmlString.Contains("<head"))
            {
                transformedXmlString = transformedXmlString.Insert(transformedXmlString.IndexOf(">", StringComparison.Ordinal) + 1, "\r\n<head>\r\n" +
                    "  <meta http-equiv=\"Content-Type\" content=\"text/html; charset=" + encoding + "\" />\r\n" +
                    "  <title>DTM Documentation</title>\r\n</head>");
            }

            if (!transformedXmlString.Contains("<html"))
            {
                transformedXmlString =
                    transformedXmlString.Insert(
                        transformedXmlString.IndexOf(">", StringComparison.Ordinal) + 1,
                        "\r\n<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\"\r\n" +
                        "  \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">\r\n" +
                        "<html xmlns=\"http://www.w3.org/1999/xhtml\">");
                transformedXmlString = transformedXmlString.Insert(transformedXmlString.Length, "\r\n</html>");
            }
            return transformedXmlString;
        }

        private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            // Logging goes through the container, so it cannot be used once the container
            // reference is null.
            Fdt1DtmContainer.LogDtmEvent(eventType, message, parameters);
        }

        #endregion
    }
}
