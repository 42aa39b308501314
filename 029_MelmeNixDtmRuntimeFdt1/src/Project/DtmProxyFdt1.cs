/*
 * Wraps one loaded FDT 1.x DTM container behind the frame's DTM proxy interfaces, translating each
 * property read or call into a container, topology or DTM-list lookup and turning most failures
 * into the runtime's causal exceptions. Child collections for blocks, modules, communication
 * channels and process channels are built lazily on first access and then cached. Channel proxies
 * come from the channel ids listed in the DTM's parameter XML, matched against the COM channel
 * collection the DTM returns. Bus addresses are set by sending a dtmOut XML document to the parent
 * channel's sub-topology interface and parsing the answer for errors. Reports are fetched as
 * documentation XML, turned into HTML with XSLT and written as files. Initialize must run before
 * nearly every other member, because they read the container, the DTM list or the topology that it
 * stores.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using static MelmeNix.Runtime.Utilities.DynamicWaitEvent;
    using MelmeNix.Runtime.Exceptions;
    using EnvironmentBrokenException = MelmeNix.Runtime.Exceptions.COMEnvironmentBrokenException;
    using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas;
    using MelmeNix.Runtime.Xml;
    using MelmeNix.DtmRuntime.Fdt1.Persistence;
    using Ralronex.Common.Definitions;
    using Ralronex.Fdt100;
    using MSXML2;
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Reflection;
    using System.Security;
    using System.Security.Permissions;
    using System.Text;
    using System.Xml;
    using System.Xml.Xsl;
    using Fdt;
    using Fdt.Dtm;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.Reporting;
    using ApplicationId = Fdt.Dtm.Functions.ApplicationId;
    using IDtm = Ralronex.Fdt100.IDtm;

    internal partial class DtmProxyFdt1 : DtmProxyBase, IDisposable, IProxyBaseFunctions, IDTMProxy, IFDT12xDTMProxy, IDTMProxyBase, IProxyBaseOnline
    {
        /// <summary>
        /// Created in Initialize against the container's ClientReferences with the "DTMPROXY:"
        /// prefix, and disposed in Dispose(true) only while the container is still set.
        /// </summary>
        private ReferenceHolder clientReference;
        /// <summary>
        /// Topology that supplies this DTM's node and children, its parent channel for
        /// SetBusAddress, and the online and offline transitions.
        /// </summary>
        private IDtmRuntimeTopology topology;
        /// <summary>
        /// DTM list keyed by DTMID; state, bus addresses and type info are read from this DTM's
        /// entry, which is cast to DtmListItemFdt1 where FDT1 fields are needed.
        /// </summary>
        private IDtmRuntimeDtmList dtmRuntimeDtmList;
        /// <summary>
        /// Lazily built caches: each stays null until its property is first read, and a creation
        /// that throws leaves it null so the next read tries again. Dispose(true) disposes and
        /// clears the module and channel caches.
        /// </summary>
        private DtmProxyCollection dtmComponents;
        private ModuleProxyCollection moduleProxies;
        private CommChannelProxyCollection commChannelProxies;
        private ProcessChannelProxyCollection processChannels;
        
        /// <summary>
        /// Created on the first ScanHardware call and kept, so CancelScanHardware and
        /// IsScanningForHardware can reach the same scan later; while null, no scan has been
        /// requested.
        /// </summary>
        private ScanManagerFdt1 scanManagerFdt1;

        /// <summary>
        /// Cache behind CommChannelInfos, rebuilt whenever it is null or empty and dropped in
        /// OnDtmParameterChanged while no channel proxies exist.
        /// </summary>
        private ReadOnlyCollection<CommChannelInfo> commChannelInfos;
        
        /// <summary>
        /// String form of the system tag GUID, set once in Initialize; it is the key used in the
        /// DTM list and in the topology.
        /// </summary>
        private string dtmId;

        /// <summary>
        /// Backing field for HideIdentificationAreaOnUiFunctions; it is only stored and returned.
        /// </summary>
        private bool hideIdenification;
        
        /// <summary>
        /// The container stays null until Initialize sets it, so members that read DtmContainerFdt1
        /// need Initialize to have run first.
        /// </summary>
        public DtmProxyFdt1(IBaseAspects aspects)
            : base(aspects)
        {
            this.DtmContainerFdt1 = null;
        }

        /// <summary>
        /// Finalizer path: Dispose(false) only drops references, and any exception is swallowed
        /// because an exception escaping a .NET finalizer ends the process.
        /// </summary>
        ~DtmProxyFdt1()
        {
            try
            {
                this.Dispose(false);
            }
            catch (Exception)
            {
                // ignored
            }
        }

        /// <summary>
        /// Reading this builds the Blocks collection if it does not exist yet, which loads every
        /// child block DTM, so it is not a cheap check.
        /// </summary>
        public bool HasBlocks
        {
            get
            {
                try
                {
                    return this.Blocks.Count() > 0;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy057, ex);
                }
            }
        }

        public IDTMProxyList Blocks
        {
            get
            {
                try
                {
                    // Builds the block proxies on first access and caches them.
                    return this.dtmComponents ?? (this.dtmComponents = this.CreateBtmProxyCollection());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy057, ex);
                }
            }
        }

        public FDTVersion FdtVersion
        {
            get
            {
                // Comes from this DTM's list entry type info, not from the container.
                return this.DTMDeviceTypeInfo.SupportedFDTVersion;
            }
        }

        public bool HasModules
        {
            get
            {
                // Builds the module collection on first access; errors come wrapped from the
                // Modules getter.
                return this.Modules.Count() > 0;
            }
        }

        public IModuleProxyList Modules
        {
            get
            {
                try
                {
                    // Internal modules from the parameter XML and child module DTMs are combined
                    // into one cached collection on first access.
                    return this.moduleProxies ?? (this.moduleProxies = this.CreateModuleProxyCollection());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy026, ex);
                }
            }
        }

        public bool HasCommChannels
        {
            get
            {
                try
                {
                    // Answers from the channel info list rather than from the channel proxies,
                    // though filling in missing protocols can still build the proxies.
                    return this.CommChannelInfos.Any();
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy027, ex);
                }
            }
        }

        public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
        {
            get
            {
                try
                {
                    // An empty list counts as not built, so a DTM that reports no channels is
                    // queried again on every read.
                    if (this.commChannelInfos == null || this.commChannelInfos.Count == 0)
                    {
                        this.commChannelInfos = CreateCommChannelInfos();
                    }

                    return this.commChannelInfos;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy027, ex);
                }
            }
        }

        public ICommChannelProxyList CommChannels
        {
            get
            {
                try
                {
                    // Built once from the parameter XML channel ids and the DTM's COM channels,
                    // then cached until Dispose.
                    return this.commChannelProxies ?? (this.commChannelProxies = this.CreateCommChannelProxyCollection());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy027, ex);
                }
            }
        }

        public bool HasProcessChannels
        {
            get
            {
                try
                {
                    return this.ProcessChannels.Count() > 0;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy028, ex);
                }
            }
        }

        public IProcessChannelProxyList ProcessChannels
        {
            get
            {
                try
                {
                    // Built once and cached; channel errors during the build are only logged, so a
                    // partial collection can be cached.
                    return processChannels ?? (processChannels = this.CreateProcessChannelProxies());
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy029, ex);
                }
            }
        }

        DTMStateEnum IDTMProxy.DTMState
        {
            get
            {
                try
                {
                    // The cast expects this DTM's list entry to be an FDT1 item; a missing entry
                    // or another item type surfaces as the wrapped causal exception.
                    return ((DtmListItemFdt1)this.dtmRuntimeDtmList[this.DTMID]).DTMState;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy037, ex);
                }
            }
        }

        public string DTMID
        {
            get
            {
                return this.dtmId;
            }
        }

        private void SetDtmId(string id)
        {
            this.dtmId = id;
        }

        public string TAG
        {
            get
            {
                // The tag is held by the container, not by this proxy.
                return this.DtmContainerFdt1.GetDtmTag();
            }

            set
            {
                // Null and empty tags are refused, as the FDT 2 and FDT 3 proxies refuse them.
                if (string.IsNullOrEmpty(value))
                {
                    if (value == null)
                    {
                        throw new ArgumentNullException("value", Resources.FrameProjectResources.InvalidDtmTag);
                    }

                    throw new ArgumentException(Resources.FrameProjectResources.InvalidDtmTag, "value");
                }

                // The tag is checked for null and empty above before it reaches the container.
                this.DtmContainerFdt1.SetDtmTag(value, true);
            }
        }

        public virtual BusAddress[] BusAddress
        {
            get
            {
                try
                {
                    // Bus addresses are taken from this DTM's FDT1 list entry; unlike the other
                    // getters, the wrapped exception is raised with a null source.
                    return ((DtmListItemFdt1)this.dtmRuntimeDtmList[this.DTMID]).BusAddresses;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(null, Resources.FrameProjectResources.DTMProxy012, ex);
                }
            }
        }

        public DeviceStatusEnum DeviceStatus
        {
            get
            {
                // A DTM without the online diagnosis interface yields None after an info log; no
                // exception is raised in that case.
                var onlineDiagnosis = this.DtmContainerFdt1.Fdt12XDtmObject as IDtmOnlineDiagnosis;

                if (onlineDiagnosis == null)
                {
                    this.LogDtmEvent(LogEventTypeEnum.Info, Resources.FrameProjectResources.DTMProxy042);
                    return DeviceStatusEnum.None;
                }
                try
                {
                    // Reading the status connects the DTM with autoconnect when its state is below
                    // Online, so this getter can change the connection state.
                    if (this.DtmContainerFdt1.DtmState < DTMStateMachineEnum.Online)
                    {
                        this.GoOnline(ConnectMode.autoconnect);
                    }

                    this.LogDtmEvent(
                         LogEventTypeEnum.Info, Resources.RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels);

                    // The DTM returns its status as an XML document string; an empty answer is
                    // reported as a DTMException.
                    var xml = onlineDiagnosis.GetDeviceStatus();

                    if (string.IsNullOrEmpty(xml))
                    {
                        throw new DTMException(
                             this,
                             this.DtmContainerFdt1.DtmId,
                             Resources.FrameProjectResources.DTMProxy044);
                    }

                    // Every exception in this block, including the DTMException above and failures
                    // of GoOnline, reaches the caller as DTMFunctionNotSupportedException with the
                    // original as its inner exception.
                    return this.GetDeviceStatusFromXml(xml);
                }
                catch (Exception ex)
                {
                    throw new DTMFunctionNotSupportedException(
                             this,
                             this.DtmContainerFdt1.DtmId,
                             Resources.FrameProjectResources.DTMProxy014,
                             ex);
                }
            }
        }

        public virtual bool IsBusy
        {
            get
            {
                try
                {
                    return this.DtmContainerFdt1.IsBusy;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy015, ex);
                }
            }
        }

        public virtual bool IsGUIOpened
        {
            get
            {
                try
                {
                    return this.DtmContainerFdt1.HasOpenUserInterfaces;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy016, ex);
                }
            }
        }

        public DTMParameterXml DTMParameters
        {
            get
            {
                try
                {
                    // A new wrapper is built over the container's current parameter XML on each
                    // read, so callers do not share one instance.
                    return new DTMParameterXml(this.DtmContainerFdt1.DtmParameterXml);
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy017, ex);
                }
            }

            set
            {
                try
                {
                    // The null check throws ArgumentNullException, which the InvalidCastException
                    // catch below does not handle, so it reaches the caller before any save.
                    if (value == null)
                    {
                        throw new ArgumentNullException("value");
                    }

                    this.DtmContainerFdt1.DtmParameterXml = value.FdtXml;
                }
                catch (InvalidCastException ex)
                {
                    // An invalid cast is only logged, and the save below still runs with the
                    // container's previous parameters.
                    this.LogEvent(LogEventTypeEnum.Exception, ex.Message);
                }

                try
                {
                    // Each assignment persists the DTM at once; a save failure is wrapped as a
                    // causal exception.
                    this.Save();
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy023, ex);
                }
            }
        }

        public virtual bool IsOnline
        {
            get
            {
                try
                {
                    // The check relies on the state enum ordering: Online and every state after it
                    // count as online.
                    return this.DtmContainerFdt1.DtmState >= DTMStateMachineEnum.Online;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy031, ex);
                }
            }
        }

        public bool IsScanningForHardware
        {
            get
            {
                // A DTM that cannot scan hardware never reports an active scan, whatever the scan
                // manager holds.
                if (!this.SupportsHardwareScan) 
                {
                    return false;
                }
                // False before the first ScanHardware call, because the manager does not exist
                // yet.
                return this.scanManagerFdt1 != null && this.scanManagerFdt1.IsScanActive;
            }
        }

        public SupportedTransfer SupportedOnlineTransfer
        {
            get
            {
                if (this.DtmContainerFdt1.SupportsOnlineFunctions)
                {
                    // Online transfer is all or nothing: both directions when the container
                    // supports online functions, otherwise none.
                    return SupportedTransfer.upload | SupportedTransfer.download;   
                }

                return SupportedTransfer.none;
            }
        }

        public bool SupportsHardwareScan
        {
            get
            {
                // Scan support is decided only by whether the COM DTM object implements
                // IDtmHardwareIdentification.
                return this.DtmContainerFdt1.Fdt12XDtmObject is IDtmHardwareIdentification;
            }
        }

        public virtual DTMItemInfoListXml DTMInstanceDataList
        {
            get
            {
                return this.DtmContainerFdt1.GetDtmInstanceDataList();
            }
        }

        public virtual IDtm FDTDTM
        {
            get
            {
                try
                {
                    // The ProgId is logged only when the type info carries FDT1 data; the COM
                    // object is returned either way.
                    if (this.DtmContainerFdt1.DtmDeviceTypeInfo is ITypeInfoProviderFdt1)
                    {
                        var info = string.Format(
                            CultureInfo.InvariantCulture,
                            Resources.FrameProjectResources.DTMProxy003,
                            ((ITypeInfoProviderFdt1)this.DtmContainerFdt1.DtmDeviceTypeInfo).DtmProgId,
                            this.DtmContainerFdt1.DtmDeviceTypeInfo.Name);

                        this.LogEvent(LogEventTypeEnum.Verbose, info);
                    }

                    return this.DtmContainerFdt1.Fdt12XDtmObject;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy021, ex);
                }
            }
        }

        public virtual ITypeInfoProvider DTMDeviceTypeInfo
        {
            get
            {
                // Type info comes from this DTM's list entry keyed by DTMID.
                return this.dtmRuntimeDtmList[this.DTMID].DTMTypeInfo;
            }
        }

        public int DTMProcessID
        {
            get
            {
                return this.DtmContainerFdt1.DtmProcessId;
            }
        }

        public virtual string FDTXmlFunctions
        {
            get
            {
                try
                {
                    return this.DtmContainerFdt1.DtmFunctionsXml;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy004, ex);
                }
            }
        }

        public virtual IDtmFunctionXml DtmFunctionXml
        {
            get
            {
                try
                {
                    // A new parsed wrapper is built over the functions XML on each read.
                    return new DTMFunctionXml(this.FDTXmlFunctions);
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy004, ex);
                }
            }
        }

        FunctionInfo IProxyBaseFunctions.DTMFunctions
        {
            get
            {
                // The functions XML is parsed again on every read; nothing is cached here.
                var functionInfo = new FunctionInfo();
                new DtmFunctionsSchema().ParseFdtElement(this.FDTXmlFunctions, functionInfo);
                return functionInfo;
            }
        }

        public string DefaultFunctionId
        {
            get
            {
                // The setting is read on each call and defaults to false when absent.
                var showHardwareIdentificationFunctionAlways =
                     this.Settings.GetSetting("ShowHardwareIdentificationFunctionAlways", false);

                if (showHardwareIdentificationFunctionAlways)
                {
                    this.LogEvent(
                         LogEventTypeEnum.Verbose,
                         "Setting 'ShowHardwareIdentificationFunctionAlways' has been set to true. "
                         + "This setting will be removed in the next release.");
                }

                // Being online changes which function XmlFunctions picks as the default; the
                // parsed FunctionInfo default is used only when that lookup gives null.
                var isOnlineFunction = this.DtmContainerFdt1.DtmState >= DTMStateMachineEnum.Online;

                // An FDT 1.2 functions document names its default function by the defaultFunctionId of its root.
                return XmlFunctions.GetDefaultFunctionId(
                         this.FDTXmlFunctions, isOnlineFunction, showHardwareIdentificationFunctionAlways)
                       ?? ((IProxyBaseFunctions)this).DTMFunctions.DefaultFunctionId?.ToString(CultureInfo.InvariantCulture);
            }
        }

        public ReportInfo AvailableReports
        {
            get
            {
                // Report definitions are parsed from the same functions XML as DTMFunctions, again
                // on every read.
                var reportInfo = new ReportInfo();
                new DtmReportsSchema().ParseFdtElement(this.FDTXmlFunctions, reportInfo);
                return reportInfo;
            }
        }

        public bool HideIdentificationAreaOnUiFunctions
        {
            get
            {
                return this.hideIdenification;
            }

            set
            {
                this.hideIdenification = value;
            }
        }

        /// <summary>
        /// Null before Initialize and after Dispose; most members dereference it without a check.
        /// </summary>
        internal DtmContainerFdt1 DtmContainerFdt1 { get; private set; }

        private void SetDtmContainerFdt1(DtmContainerFdt1 container)
        {
            this.DtmContainerFdt1 = container;
        }

        /// <summary>
        /// Converts DTM ids into ChildBusAddress entries and forwards them to the array overload.
        /// For example, ids "a" and "b" give two entries sent with the visibility chosen below.
        /// </summary>
        public void SetChildBusAddresses(string[] childDtmIds)
        {
            if (childDtmIds == null)
            {
                throw new ArgumentNullException("childDtmIds");
            }

            // Only DTMs of FDT version 1.2.1 take part; for any other version the call returns
            // without doing anything.
            if (this.FdtVersion != FDTVersion.FdtVersion121)
            {
                return;
            }

            var childBusAddresses = new List<ChildBusAddress>();

            foreach (var id in childDtmIds)
            {
                var childBusAddress = new ChildBusAddress(null, id);
                childBusAddresses.Add(childBusAddress);
            }

            // A frame with a GUI lets the DTM show its user interface as its UI function defines;
            // without a GUI the UI header is hidden.
            var visibility = this.dtmRuntimeDtmList.FrameHasGui
                                 ? ChildBusAddress.ShowUserInterfaceEnum.AsDefinedInUiFunction
                                 : ChildBusAddress.ShowUserInterfaceEnum.HideUiHeader;

            this.SetChildBusAddresses(childBusAddresses.ToArray(), visibility);
        }

        public ICustomBusAddress GetCustomBusAddress(Guid protocolId)
        {
            return this.DtmContainerFdt1.GetCustomBusAddress(protocolId, false);
        }

        public IReadOnlyCollection<BusProtocol> GetActiveProtocols()
        {
            return this.DtmContainerFdt1.ActiveProtocols;
        }
        
        public virtual void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        public virtual void Save()
        {
            this.DtmContainerFdt1.SaveDtm();
        }

        /// <summary>
        /// Sets bus addresses of several child DTMs. Children are grouped by the channel of this
        /// DTM they hang under, and each group is sent as one XML document to that channel. The DTM
        /// is saved only after every group has been accepted.
        /// </summary>
        public void SetChildBusAddresses(ChildBusAddress[] childBusAddresses, ChildBusAddress.ShowUserInterfaceEnum showUserInterface)
        {
            if (childBusAddresses == null)
            {
                throw new ArgumentNullException("childBusAddresses");
            }

            // An empty array is refused with an address-setting exception; null entries inside the
            // array are skipped instead.
            if (childBusAddresses.Length == 0)
            {
                throw new DTMAddressSettingException(this, this.DTMID, Resources.FrameProjectResources.DTMProxy012);
            }

            try
            {
                var chilDtmByParentChan = new Dictionary<string, IList<ChildBusAddress>>();

                foreach (var child in childBusAddresses)
                {
                    if (child == null)
                    {
                        continue;
                    }

                    // The child's topology node names the channel of this DTM it is connected to.
                    // For example, children A and B on channel "C1" and C on "C2" give two groups
                    // and two calls.
                    var parentId = this.topology.AllNodes[child.DTMID].GetCommChannelID(this.DTMID);

                    IList<ChildBusAddress> col;

                    if (!chilDtmByParentChan.ContainsKey(parentId))
                    {
                        col = new List<ChildBusAddress>();
                        chilDtmByParentChan.Add(parentId, col);
                    }
                    else
                    {
                        col = chilDtmByParentChan[parentId];
                    }

                    col.Add(child);
                }

                foreach (var parentId in chilDtmByParentChan.Keys)
                {
                    IList <ChildBusAddress > childAddresses = chilDtmByParentChan[parentId];

                    var arr = new ChildBusAddress[childAddresses.Count];
                    childAddresses.CopyTo(arr, 0);

                    // Each target channel must implement IFdtChannelSubTopology2; the first one
                    // that does not stops the whole operation as not supported.
                    if (!(((IFDT12xCommChannelProxy)this.CommChannels[parentId]).FDTChannel is IFdtChannelSubTopology2 chanSubTopology))
                    {
                        throw new DTMFunctionNotSupportedException(this, this.DTMID, Resources.FrameProjectResources.DTMProxy013);    
                    }
                    
                    var xml = CreateBusAddressXml(arr, showUserInterface);

                    try
                    {
                        this.LogDtmEvent(LogEventTypeEnum.Info, Resources.FrameProjectResources.DTMProxy060);

                        // The channel answers with an XML string; an empty answer is an error, and
                        // any other answer is checked for a non-OK result.
                        var result = chanSubTopology.SetChildrenAdresses(xml);

                        if (string.IsNullOrEmpty(result))
                        {
                            throw new DTMAddressSettingException(
                                     this, this.DTMID, Resources.FrameProjectResources.DTMProxy061);
                        }

                        // This returns only when the answer reports OK and throws a detailed
                        // address-setting exception otherwise.
                        this.PrepareAndThrowInvalidConfigurationException(result);
                    }
                    catch (Exception ex)
                    {
                        // Any failure for this channel, including the detailed exception above, is
                        // rewrapped and kept as the inner exception, and groups after it are not
                        // sent.
                        throw new DTMAddressSettingException(
                                 this, this.DTMID, Resources.FrameProjectResources.DTMProxy013, null, ex);
                    }
                    }

                // Saving comes after all channel calls have succeeded.
                this.Save();
            }
            catch (Exception ex)
            {
                // The outer wrap also catches the argument-free failures above, such as a missing
                // topology node or channel.
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy013, ex);
            }
        }

        /// <summary>
        /// Sets this DTM's own bus address through its parent. The topology gives the parent node
        /// and channel, and the parent must be an FDT 1.2.x DTM. When the parent channel lacks
        /// IFdtChannelSubTopology2, the address goes straight to this container; otherwise a
        /// one-child XML document is sent to the channel.
        /// </summary>
        public void SetBusAddress(bool assertDialog, BusAddress busAddress)
        {
            try
            {
                string nodeId = null;
                // nodeId is filled in by the topology with the parent DTM's node id, which is then
                // the key into the DTM list.
                var channelId = this.topology.GetParentCommChannelId(this.DTMID, ref nodeId);

                var listElem = this.dtmRuntimeDtmList[nodeId];

                var fdtVersion = listElem.DTMTypeInfo.SupportedFDTVersion;

                // FDT 2.x parents are refused before the 1.2.x check below.
                if (fdtVersion.IsFdt2X)
                {
                    throw new RuntimeFrameException(this, "SetBusAddress is an FDT1 function only.");
                }

                if (!fdtVersion.IsFdt12X)
                {
                    throw new RuntimeFrameException(this, "SetBusAddress is not supported by current FDT driver.");
                }

                // The parent DTM is opened for this call only; the using block disposes that
                // proxy, and the finally below disposes the channel proxy taken from it.
                using (var dtmProxy1 = listElem.OpenDTM())
                {
                    var parentChannel = (IFDT12xCommChannelProxy)dtmProxy1.GetCommChannelByChannelId(channelId);

                    try
                    {
                        if (!(parentChannel.FDTChannel is IFdtChannelSubTopology2 chanSubTopology2))
                        {
                            this.DtmContainerFdt1.SetBusAddress(busAddress);
                        }
                        else
                        {
                            // The assertDialog flag and this DTM's id go into the XML document.
                            var xml = CreateBusAddressXml(busAddress, assertDialog, this.DTMID);

                            try
                            {
                                this.LogDtmEvent(LogEventTypeEnum.Info, Resources.FrameProjectResources.DTMProxy060);
                                var result = chanSubTopology2.SetChildrenAdresses(xml);

                                if (string.IsNullOrEmpty(result))
                                {
                                    // Errors about the answer are reported against the parent node
                                    // id, not against this DTM.
                                    throw new DTMAddressSettingException(
                                            this,
                                            nodeId, 
                                            Resources.FrameProjectResources.DTMProxy061);
                                }

                                this.PrepareAndThrowInvalidConfigurationException(result);
                            }
                            catch (Exception ex)
                            {
                                throw new DTMAddressSettingException(
                                            this, nodeId, Resources.FrameProjectResources.DTMProxy013, null, ex);
                            }
                        }

                        // Both paths save this DTM after the address has been accepted.
                        this.Save();
                    }
                    finally
                    {
                        if (parentChannel != null)
                        {
                            parentChannel.Dispose();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy013, ex);
            }
        }

        public virtual DTMItemListXml ReadDTMInstanceData(DTMItemSelectionListXml dtmItemSelection)
        {
            if (dtmItemSelection == null)
            {
                throw new ArgumentNullException("dtmItemSelection");    
            }
            // Reads instance data from the container without going online.
            return this.DtmContainerFdt1.ReadDtmInstanceData(dtmItemSelection);
        }

        public virtual DTMItemListXml WriteDTMInstanceData(DTMItemListXml dtmItemList)
        {
            if (dtmItemList == null)
            {
                throw new ArgumentNullException("dtmItemList");
            }

            return this.DtmContainerFdt1.WriteDtmInstanceData(dtmItemList);
        }

        public virtual bool ExecuteDefaultFunction()
        {
            // The default function is executed non-modally.
            return this.OpenGUI(false);
        }

        public virtual bool OpenGUI(bool modal)
        {
            try
            {
                // The default id depends on the online state and the functions XML.
                string functionId = this.DefaultFunctionId;

                if (functionId == null)
                {
                    // A DTM without a default function yields false instead of an exception.
                    return false;
                }

                this.ExecuteFunction(functionId, modal);
                return true;
            }
            catch (EnvironmentBrokenException)
            {
                // A broken COM environment passes through unchanged, so callers can tell it apart
                // from ordinary failures.
                throw;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy005, ex);
            }
        }

        public virtual bool OpenGUI(ApplicationId applicationId)
        {
            // Non-modal form of the application overload below.
            return this.OpenGUI(applicationId, false);
        }

        /// <summary>
        /// Opens the GUI function that serves a given application. Among the functions marked
        /// guiFunction='true', it looks for an ApplicationId element whose child named "FDT_" plus
        /// the application value has the text 'true'. For an application value X, that child is
        /// FDT_X. It returns false when nothing matches, when the match carries a Restriction of
        /// "forbidden", or when it has no FunctionId attribute.
        /// </summary>
        public virtual bool OpenGUI(ApplicationId applicationId, bool modal)
        {
            var appIdString = "FDT_" + applicationId;

            try
            {
                var dtmString = "FDTFunctions/FDT/Function[FDTCapabilities[@guiFunction='true']]";
                var appIdXPath = dtmString + "/ApplicationIdList/ApplicationId[" + appIdString + "='true']";

                var xmlDoc = new XmlDocument();

                // The FDT, XSI and XSD prefixes are registered, though the query paths below use
                // unprefixed names.
                var nameSpaceManager = new XmlNamespaceManager(xmlDoc.NameTable);
                nameSpaceManager.AddNamespace(Fdt1Namespaces.FdtPrefix, Fdt1Namespaces.FdtNamespace);
                nameSpaceManager.AddNamespace(Fdt1Namespaces.XsiPrefix, Fdt1Namespaces.XsiNamespace);
                nameSpaceManager.AddNamespace(Fdt1Namespaces.XsdPrefix, Fdt1Namespaces.XsdNamespace);

                // The functions XML is parsed again on each call, so changes to the DTM's
                // functions show up at once.
                xmlDoc.LoadXml(this.FDTXmlFunctions);

                var result = (XmlElement)xmlDoc.SelectSingleNode(appIdXPath, nameSpaceManager);

                if (result == null)
                {
                    return false;
                }

                var restriction = result.SelectSingleNode("Restriction", nameSpaceManager);
                if (restriction != null && restriction.InnerText == "forbidden")
                {
                    return false;
                }

                var attributeNode = result.GetAttributeNode("FunctionId");

                if (attributeNode == null)
                {
                    return false;
                }

                // The FunctionId attribute of the matched element names the function to run.
                this.ExecuteFunction(attributeNode.Value, modal);

                return true;
            }
            catch (EnvironmentBrokenException)
            {
                throw;
            }
            catch (TargetInvocationException)
            {
                // Exceptions from reflection-based invocation are also rethrown unchanged.
                throw;
            }
            catch (Exception ex)
            {
                // Every other failure is wrapped in a DTMException whose message includes the
                // application id.
                var eMessage = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.DTMProxy006, applicationId);
                throw new DTMException(this, this.DTMID, eMessage, ex);
            }
        }

        public virtual void CloseAllGUIs()
        {
            try
            {
                // All user interfaces the container has opened for this DTM are closed; failures
                // are wrapped as causal exceptions.
                this.DtmContainerFdt1.CloseAllOpenedUserInterfaces(false);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy025, ex);
            }
        }

        /// <summary>
        /// Turns a frame FunctionItem into an FDT1 command id. An executable function uses its
        /// numeric id in invariant culture, so 12 becomes "12"; a document function uses the
        /// original string of its path or URL. Any other item, or an empty result, is refused as an
        /// argument error. Success always returns Guid.Empty.
        /// </summary>
        public Guid ExecuteFunction(FunctionItem function)
        {
            if (function == null)
            {
                throw new ArgumentNullException("function");
            }

            var cmdId = string.Empty;

            if (function is ExecutableFunction)
            {
                var cmdFunction = (ExecutableFunction)function;
                cmdId = cmdFunction.FunctionId.ToString(CultureInfo.InvariantCulture);
            }
            else if (function is DocumentFunction)
            {
                var docFunction = (DocumentFunction)function;
                cmdId = docFunction.Document.PathOrUrl.OriginalString;
            }

            if (string.IsNullOrEmpty(cmdId))
            {
                throw new ArgumentException("Empty command id in FDT1 function", "function");
            }

            try
            {
                this.ExecuteFunction(cmdId, false);

                // Guid.Empty is returned on every successful call.
                return Guid.Empty;
            }
            catch (EnvironmentBrokenException)
            {
                throw;
            }
            catch (TargetInvocationException)
            {
                throw;
            }
            catch (Exception ex)
            {
                throw new DTMException(
                    this, this.DTMID, Resources.RuntimeFrameResources.DtmExceptionExceptionDuringExecutionOfFunction, ex);
            }
        }

        public void ExecuteCommandFunction(ExecutableFunction command, FdtList<FunctionArgument> arguments)
        {
            if (command == null)
            {
                throw new ArgumentNullException("command");
            }

            // Delegates to the FunctionItem overload above.
            this.ExecuteFunction(command);
        }

        /// <summary>
        /// A null id and an empty id raise different exception types with different messages.
        /// </summary>
        public void ExecuteFunction(string functionId, bool modal)
        {
            if (string.IsNullOrEmpty(functionId))
            {
                if (functionId == null)
                {
                    throw new ArgumentNullException("functionId", Resources.RuntimeFrameResources.ArgumentNullExceptionInvalidFunctionId);
                }

                throw new ArgumentException(Resources.RuntimeFrameResources.ArgumentExceptionInvalidFunctionId, "functionId");
            }

            try
            {
                // Failures are wrapped with a message naming the function id; a broken COM
                // environment passes through unchanged.
                this.DtmContainerFdt1.ExecuteFunction(functionId, modal);
            }
            catch (EnvironmentBrokenException)
            {
                throw;
            }
            catch (Exception ex)
            {
                var eMessage = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.DTMProxy007, functionId);
                throw RuntimeFrameException.GetCausalException(this, eMessage, ex);
            }
        }

        /// <summary>
        /// Renders a report with the assembly's embedded default XSLT. The report id must name an
        /// executable report in the DTM's report tree, checked before any loading.
        /// </summary>
        public string GetReport(int reportId, Uri targetDirectory)
        {
            if (targetDirectory == null)
            {
#pragma warning disable CA1055
                throw new ArgumentNullException("targetDirectory");
            }

            if (!this.IsReportIdValid(reportId))
            {
                throw new InvalidOperationException(Resources.RuntimeFrameResources.InvalidOperationExceptionSpecifiedReportDoesNotExist);
            }

            // The stylesheet is an embedded manifest resource; a missing or zero-length stream is
            // reported as a runtime error.
            var defaultXslStream = Assembly.GetExecutingAssembly().GetManifestResourceStream("MelmeNix.DtmRuntime.Fdt1.Rendering.DefaultXslt.xsl");

            if (defaultXslStream == null || defaultXslStream.Length == 0)
            {
                throw new RuntimeFrameException(this, "The default xsl file could not be found");
            }

            var xslCompiled = new XslTransform();

            try
            {
                // The resolver is wrapped in a permission set that grants nothing, with web access
                // set to none, and DTDs are prohibited while the stylesheet loads.
                var permission = new PermissionSet(PermissionState.None);
                permission.AddPermission(new WebPermission(PermissionState.None));
                var xmlResolver = new XmlSecureResolver(new XmlUrlResolver(), permission);

                using (var xml = new XmlTextReader(defaultXslStream))
                {
                    xml.ProhibitDtd = true;
                    xml.XmlResolver = xmlResolver;

                    xslCompiled.Load(xml);
                }
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(this, "Error loading default.xsl", ex);
            }

            // true marks the default stylesheet, which enables the DTM's own HTML content path and
            // style embedding in GetReportInternal.
            return this.GetReportInternal(reportId, targetDirectory, xslCompiled, true);
        }

        /// <summary>
        /// Renders a report with stylesheet text supplied by the caller; this overload does not
        /// check the report id against the report list.
        /// </summary>
        public string GetReport(int reportId, Uri targetDirectory, string customXsl)
        {
            if (targetDirectory == null)
            {
                throw new ArgumentNullException("targetDirectory");
            }

            if (customXsl == null)
            {
                throw new ArgumentNullException("customXsl");
            }

            var xslCompiled = new XslTransform();

            try
            {
                using (var stringReader = new StringReader(customXsl))
                {
                    var permission = new PermissionSet(PermissionState.None);
                    permission.AddPermission(new WebPermission(PermissionState.None));
                    var xmlResolver = new XmlSecureResolver(new XmlUrlResolver(), permission);

                    using (var xml = new XmlTextReader(stringReader))
                    {
                        xml.ProhibitDtd = true;
                        xml.XmlResolver = xmlResolver;
                        xslCompiled.Load(xml);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure while loading the custom stylesheet is reported as an invalid
                // customXsl argument.
                throw new ArgumentException("The specified xslt content is invalid.", "customXsl", ex);
            }
#pragma warning restore CA1055

            // false skips the DTM's own HTML content path and the style embedding.
            return this.GetReportInternal(reportId, targetDirectory, xslCompiled, false);
        }

        public bool GetFunctionStatusChecked(int functionId)
        {
            return this.DtmContainerFdt1.GetFunctionStatusChecked(functionId);
        }

        public virtual void GoOnline(ConnectMode connectMode)
        {
            // An empty string stands for no additional info.
            this.GoOnline(connectMode, string.Empty);
        }

        public virtual void GoOnline(ConnectMode connectMode, string additionalInfo)
        {
            try
            {
                // Going online runs through the topology rather than the container, with device
                // type checking turned off.
                this.topology.SetDtmOnline(connectMode, DeviceTypeCheckMode.none, this.DTMID, additionalInfo);
            }
            catch (Exception ex)
            {
                // A DTMException is logged and rethrown unchanged; other failures are wrapped as
                // causal exceptions.
                if (ex is DTMException)
                {
                    this.LogDtmEvent(LogEventTypeEnum.Info, Resources.FrameProjectResources.DTMProxy029);
                    throw;
                }

                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy029, ex);
            }
        }

        public virtual void GoOffline(bool forceOffline)
        {
            try
            {
                // Offline also goes through the topology; forceOffline is passed on as given.
                this.topology.SetDtmOffline(this.DTMID, forceOffline);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy030, ex);
            }
        }

        /// <summary>
        /// Uploads parameters from the device. An offline DTM is first connected with autoconnect
        /// and its instance data list is read. When the container defines a positive
        /// DtmOnlineOperationDelay, the call then waits that long before the upload starts. An
        /// already online DTM uploads straight away.
        /// </summary>
        public virtual void UploadParameters()
        {
            try
            {
                if (this.DtmContainerFdt1.DtmState < DTMStateMachineEnum.Online)
                {
                    this.GoOnline(ConnectMode.autoconnect);
                    var tempDtmXml = this.DTMInstanceDataList;

                    if (this.DtmContainerFdt1.DtmOnlineOperationDelay > 0)
                    {
                        // A new local event is waited on for the configured delay, giving the
                        // device a pause after connecting.
                        new Win32Event(false).Wait(this.DtmContainerFdt1.DtmOnlineOperationDelay);
                    }
                }

                this.DtmContainerFdt1.UploadParameters();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy032, ex);
            }
        }

        /// <summary>
        /// Same connect-and-wait steps as UploadParameters, without reading the instance data list.
        /// </summary>
        public virtual void DownloadParameters()
        {
            try
            {
                if (this.DtmContainerFdt1.DtmState < DTMStateMachineEnum.Online)
                {
                    this.GoOnline(ConnectMode.autoconnect);

                    if (this.DtmContainerFdt1.DtmOnlineOperationDelay > 0)
                    {
                        new Win32Event(false).Wait(this.DtmContainerFdt1.DtmOnlineOperationDelay);
                    }
                }

                this.DtmContainerFdt1.DownloadParameters();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy033, ex);
            }
        }

        public bool CancelOperation()
        {
            try
            {
                return this.DtmContainerFdt1.CancelOperation();
            }
            catch (InvalidOperationException)
            {
                // InvalidOperationException from the container passes through unchanged; other
                // failures are wrapped.
                throw;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy034, ex);
            }
        }

        public void ReadDTMDeviceDataList(DTMDeviceDataListReadHandler handler)
        {
            if (handler == null)
            {
                throw new ArgumentNullException("handler");
            }
            try
            {
                // Unlike ReadDTMDeviceData, this does not connect first; the handler gets the
                // result from the container.
                this.DtmContainerFdt1.ReadDtmDeviceDataList(handler);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy065, ex);
            }
        }
        
        public void ReadDTMDeviceData(DTMItemSelectionListXml selectedItemXml, DTMDeviceDataReadWriteHandler handler)
        {
            if (selectedItemXml == null)
            {
                throw new ArgumentNullException("selectedItemXml");
            }
            if (handler == null)
            {
                throw new ArgumentNullException("handler");
            }
            try
            {
                // Reading device data connects the DTM with autoconnect first when it is below
                // Online.
                if (this.DtmContainerFdt1.DtmState < DTMStateMachineEnum.Online)
                {
                    this.GoOnline(ConnectMode.autoconnect);    
                }

                this.DtmContainerFdt1.ReadDtmDeviceData(selectedItemXml, handler);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy066, ex);
            }
        }

        public void WriteDTMDeviceData(DTMItemListXml instanceData, DTMDeviceDataReadWriteHandler handler)
        {
            if (instanceData == null)
            {
                throw new ArgumentNullException("instanceData");
            }
            if (handler == null)
            {
                throw new ArgumentNullException("handler");
            }
            try
            {
                // Writing device data does not connect first; the container receives the data and
                // the handler as given.
                this.DtmContainerFdt1.WriteDtmDeviceData(instanceData, handler);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy067, ex);
            }
        }

        public bool CancelDTMDeviceDataOperation()
        {
            // Cancellation is passed to the container without any wrapping.
            return this.DtmContainerFdt1.CancelDtmDeviceDataOperation();
        }

        /// <summary>
        /// Starts a hardware scan. The steps run in a fixed order: check the handler, create the
        /// scan manager if needed, refuse when busy or unsupported, mark the DTM busy, connect and
        /// start the scan. Any failure after the busy flag is set clears it again and is wrapped.
        /// </summary>
        public void ScanHardware(DTMScanResultHandler handler)
        {
            if (handler == null)
            {
                throw new ArgumentNullException("handler", Resources.FrameProjectResources.DTMProxy070);
            }

            if (this.scanManagerFdt1 == null)
            {
                // The manager is created before the busy and support checks, so it can exist even
                // when this call is refused.
                this.scanManagerFdt1 = new ScanManagerFdt1(this, this.DtmContainerFdt1);       
            }

            if (this.IsBusy)
            {
                throw new DTMScanRequestException(this, this.DTMID, Resources.FrameProjectResources.DTMProxy071);
            }

            if (!this.SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, this.DTMID, Resources.FrameProjectResources.DTMProxy069);
            }

            try
            {
                // The busy flag stays set after a successful start; CancelScanHardware clears it
                // after a successful cancel.
                this.scanManagerFdt1.DtmContainerFdt1.SetDtmBusyState(true);

                // The scan needs an online DTM, so it connects with autoconnect first.
                this.GoOnline(ConnectMode.autoconnect);

                this.scanManagerFdt1.HardwareScan(handler);
            }
            catch (Exception ex)
            {
                this.scanManagerFdt1.DtmContainerFdt1.SetDtmBusyState(false);
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy073, ex);
            }
        }

        /// <summary>
        /// Cancels the scan started by ScanHardware. An unsupported DTM throws, false means no scan
        /// was ever requested, and a manager with no active scan throws InvalidOperationException.
        /// The busy flag is cleared only when the manager confirms the cancel.
        /// </summary>
        public bool CancelScanHardware()
        {
            if (!this.SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, this.DTMID, Resources.FrameProjectResources.DTMProxy071);
            }

            if (this.scanManagerFdt1 == null)
            {
                return false;
            }

            if (!this.scanManagerFdt1.IsScanActive)
            {
                throw new InvalidOperationException(
                        Resources.RuntimeFrameResources.InvalidOperationExceptionHardwareScanningIsNotActive);
            }

            var result = this.scanManagerFdt1.CancelScanHardware();

            if (result)
            {
                this.scanManagerFdt1.DtmContainerFdt1.SetDtmBusyState(false);
            }

            return result;
        }
        
        /// <summary>
        /// Binds the proxy to its container, list and topology. The container has to be set first,
        /// because the client reference and the event registration both read it. The DTM id is the
        /// string form of the system tag GUID, and it becomes the key for the list and topology
        /// lookups.
        /// </summary>
        internal void Initialize(
            IDtmContainerFdt1 dtmContainer, Guid systemTag, IDtmRuntimeDtmList dtmList, IDtmRuntimeTopology dtmTopology)
        {
            this.SetDtmContainerFdt1((DtmContainerFdt1)dtmContainer);
            this.clientReference = new ReferenceHolder(this.DtmContainerFdt1.ClientReferences, this, "DTMPROXY:");
            this.SetDtmId(GuidConverter.GuidToString(systemTag));

            this.dtmRuntimeDtmList = dtmList;
            this.topology = dtmTopology;
            // Container events are subscribed here and unsubscribed in Dispose(true) while the
            // container is still set.
            this.RegisterForDtmContainerEvents(this.DtmContainerFdt1.Events);

            this.LogDtmEvent(LogEventTypeEnum.Debug, Resources.RuntimeFrameResources.InitializeDtmProxy);
        }

        /// <summary>
        /// With disposing false, as from the finalizer, only references are dropped and no other
        /// object is touched. With disposing true, channel proxies are disposed, DTM module proxies
        /// are released, events are unsubscribed, the client reference is disposed and OnDisposed
        /// is raised. A second call finds the fields null and skips those steps.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposing)
            {
                this.commChannelProxies = null;
                this.processChannels = null;
                this.moduleProxies = null;
                this.SetDtmContainerFdt1(null);
                return;
            }

            try
            {
                if (this.commChannelProxies != null)
                {
                    var tempChannels = this.commChannelProxies;

                    // Every entry is cast to CommChannelProxyFdt1, which holds because
                    // CreateCommChannelProxyCollection adds only that type.
                    for (int i = 0, count = tempChannels.Count(); i < count; i++)
                    {
                        ((CommChannelProxyFdt1)tempChannels[i]).Dispose();
                    }

                    this.commChannelProxies.Clear();
                    this.commChannelProxies = null;
                }

                if (this.processChannels != null)
                {
                    var tempProcChannels = this.processChannels;

                    // Entries are ProcessChannelProxy instances, the only type
                    // CreateProcessChannelProxies adds.
                    for (int i = 0, count = tempProcChannels.Count(); i < count; i++)
                    {
                        ((ProcessChannelProxy)tempProcChannels[i]).Dispose();
                    }

                    this.processChannels.Clear();
                    this.processChannels = null;
                }

                if (this.moduleProxies != null)
                {
                    for (int i = 0, count = this.moduleProxies.Count(); i < count; i++)
                    {
                        // The module collection mixes internal module proxies with DTM module
                        // proxies; only the latter get InternalDispose, and all entries are
                        // cleared.
                        var dtmModuleProxyFdt1 = this.moduleProxies[i] as DtmModuleProxyFdt1;
                        if (dtmModuleProxyFdt1 != null)
                        {
                            dtmModuleProxyFdt1.InternalDispose();
                        }
                    }

                    this.moduleProxies.Clear();
                    this.moduleProxies = null;
                }

                if (this.DtmContainerFdt1 != null)
                {
                    // Unsubscribing needs the container's event source, so it runs before the
                    // container reference is dropped.
                    this.UnregisterFromDtmContainerEvents(this.DtmContainerFdt1.Events);
                }

                if (this.DtmContainerFdt1 != null)
                {
                    this.clientReference.Dispose();

                    // Logging goes through the container, so this message is written before the
                    // container is set to null.
                    this.LogDtmEvent(LogEventTypeEnum.Debug, Resources.RuntimeFrameResources.DisposingDtmProxy);
                    this.DtmContainerFdt1 = null;
                }
                
                this.OnDisposed();
            }
            catch (Exception ex)
            {
                // Failures during disposal are wrapped as causal exceptions, and steps after the
                // failing one do not run.
                throw RuntimeFrameException.GetCausalException(this, Resources.FrameProjectResources.DTMProxy001, ex);
            }
        }

        /// <summary>
        /// Factory for the module proxies built in CreateDtmModules, so a derived proxy can supply
        /// its own module type.
        /// </summary>
        protected virtual DtmModuleProxyFdt1 CreateDtmModuleProxyCore()
        {
            return new DtmModuleProxyFdt1(this);
        }

        /// <summary>
        /// Builds a proxy for each child node of this DTM in the topology whose type is block. Each
        /// child container is loaded through the container manager of this DTM's list entry, and a
        /// new DtmProxyFdt1 is initialized with it. A DTM missing from the topology yields an empty
        /// collection.
        /// </summary>
        protected DtmProxyCollection CreateBtmProxyCollection()
        {
           this.LogDtmEvent(LogEventTypeEnum.Debug, Resources.FrameProjectResources.DTMProxy058);
            var dtmComponent = new DtmProxyCollection();

            var nodes = this.topology.AllNodes;

            ITopologyNode node = null;

            if (nodes.Contains(this.DTMID))
            {
                node = nodes[this.DTMID];
            }
            
            if (node != null)
            {
               var childNodes = node.ChildNodes;
                var ctrMan = ((DtmListItemFdt1)this.dtmRuntimeDtmList[this.DTMID]).ContainerManager;

                foreach (var cn in childNodes)
                {
                    var item = (DtmListItemFdt1)this.dtmRuntimeDtmList[cn.NodeID];

                    if (item.DTMTypeInfo.DTMType != DtmCategory.block)
                    {
                        continue;
                    }

                    // The load handle is disposed right after Initialize; the child proxy has
                    // registered its own client reference with the container by then.
                    using (var handle = ctrMan.LoadDtm(item.SystemTag))
                    {
                        // The child is constructed with this proxy as its aspects, so it uses the
                        // same aspects as its parent.
                        var dtm = new DtmProxyFdt1(this);
                        dtm.Initialize((IDtmContainerFdt1)handle.DtmContainer, item.SystemTag, this.dtmRuntimeDtmList, this.dtmRuntimeDtmList.Topology);
                        dtmComponent.Add(item.DTMID, dtm);
                    }
                }
            }

            // The count of created block proxies is logged at debug level.
            var message = string.Format(
                    CultureInfo.InvariantCulture, Resources.FrameProjectResources.DTMProxy059, dtmComponent.Count());

            this.LogDtmEvent(LogEventTypeEnum.Debug, message);

            return dtmComponent;
        }

        /// <summary>
        /// Internal modules declared in the parameter XML are added first, then proxies for child
        /// module DTMs from the topology.
        /// </summary>
        protected ModuleProxyCollection CreateModuleProxyCollection()
        {
            this.LogDtmEvent(LogEventTypeEnum.Debug, Resources.FrameProjectResources.DTMProxy040);
            var moduleProxies = new ModuleProxyCollection();

            this.CreateInternalModules(moduleProxies);
            this.CreateDtmModules(moduleProxies);

            var message = string.Format(
                    CultureInfo.InvariantCulture, Resources.FrameProjectResources.DTMProxy041, moduleProxies.Count());

            this.LogDtmEvent(LogEventTypeEnum.Debug, message);

            return moduleProxies;
        }

        /// <summary>
        /// A null collection yields null. The COM collection is indexed through a ref object
        /// holding the channel id string.
        /// </summary>
        private IFdtChannel GetFdtChannel(IFdtChannelCollection channelCollection, string channelId)
        {
            if (channelCollection == null)
            {
                return null;
            }

            object index = channelId;
            return channelCollection.get_Item(ref index);
        }

        /// <summary>
        /// Fetches the DTM's COM channel collection. A GetChannels failure is reported as not
        /// supported. A null collection is an error only when the parameter XML lists channel ids;
        /// otherwise null is returned and callers then find no channels.
        /// </summary>
        protected IFdtChannelCollection GetChannelCollection(IDtmChannel dtmChannel)
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, Resources.RuntimeFrameResources.IDtmChannelGetChannelsCall);

            IFdtChannelCollection channelCollection;

            try
            {
                channelCollection = dtmChannel.GetChannels();
            }
            catch (Exception ex)
            {
                throw new DTMFunctionNotSupportedException(
                           this,
                           this.DtmContainerFdt1.DtmId,
                           Resources.FrameProjectResources.DTMProxy050,
                           ex);
            }

            if (channelCollection == null && this.GetChannelIdsFromParameterXml(out _).Length != 0)
            {
                throw new DTMFunctionNotSupportedException(
                           this,
                           this.DtmContainerFdt1.DtmId,
                           Resources.FrameProjectResources.DTMProxy051);
            }

            return channelCollection;
        }

        /// <summary>
        /// Builds a new proxy for one channel id instead of using the cached collection. It returns
        /// null, after logging, when the DTM has no IDtmChannel, when the id is not in the COM
        /// collection, when the channel lacks IFdtCommunication, or when the channel's type is not
        /// Communication and it has no sub-topology interface. The COM collection is released on
        /// every path.
        /// </summary>
        public ICommChannelProxy GetCommChannelByChannelId(string channelId)
        {
            this.LogDtmEvent(LogEventTypeEnum.Verbose, Resources.FrameProjectResources.DTMProxy074);

            string message;

            if (!(this.DtmContainerFdt1.Fdt12XDtmObject is IDtmChannel dtmChannel))
            {
                this.LogDtmEvent(LogEventTypeEnum.Verbose, Resources.FrameProjectResources.DTMProxy048);
                message = string.Format(
                     CultureInfo.InvariantCulture,
                     Resources.RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                     channelId,
                     "failed");
                this.LogDtmEvent(LogEventTypeEnum.Verbose, message);
                return null;
            }

            IFdtChannelCollection channelCollection = null;
            var pmIdRef = string.Empty;
            ICommChannelProxy commChannelProxy;

            try
            {
                // Channel ids and physical model id refs from the parameter XML line up by index;
                // for a matching id its ref is taken, the last match winning, and an unlisted id
                // keeps an empty ref.
                var finalChannelIds = this.GetChannelIdsFromParameterXml(out var finalPhysicalModelIdRefs);

                for (var i = 0; i < finalChannelIds.Length; i++)
                {
                    if (string.Equals(finalChannelIds[i], channelId))
                    {
                        pmIdRef = finalPhysicalModelIdRefs[i];
                    }
                }

                channelCollection = this.GetChannelCollection(dtmChannel);
                var fdtChannel = this.GetFdtChannel(channelCollection, channelId);

                if (fdtChannel == null)
                {
                    message = string.Format(
                         CultureInfo.InvariantCulture,
                         Resources.RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                         channelId,
                         "failed");
                    this.LogDtmEvent(LogEventTypeEnum.Verbose, message);
                    return null;
                }

                if (!(fdtChannel is IFdtCommunication fdtCommunication))
                {
                    // A rejected channel is released at once, because no proxy will hold it.
                    ComObjectHelper.ReleaseComObject(fdtChannel);
                    message = string.Format(
                         CultureInfo.InvariantCulture,
                         Resources.RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                         channelId,
                         "failed");
                    this.LogDtmEvent(LogEventTypeEnum.Verbose, message);
                    return null;
                }

                // The channel type flags are derived from the physical model id ref matched above.
                var channelTypes = XmlFunctions.GetChannelTypes(pmIdRef);
                var supportedTypeEndpoint = XmlFunctions.IsChannelType(channelTypes, ChannelTypes.Communication);
                var implementsSubTopology = fdtChannel is IFdtChannelSubTopology;

                if (!supportedTypeEndpoint && !implementsSubTopology)
                {
                    ComObjectHelper.ReleaseComObject(fdtChannel);
                    message = string.Format(
                         CultureInfo.InvariantCulture,
                         Resources.RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                         channelId,
                         "failed");
                    this.LogDtmEvent(LogEventTypeEnum.Verbose, message);
                    return null;
                }

                // On success the COM channel is not released here; the new proxy holds it.
                commChannelProxy = new CommChannelProxyFdt1(this, fdtCommunication, channelId, pmIdRef, this);
            }
            catch
            {
                // Unexpected failures are logged as errors and rethrown unchanged, after the
                // finally has released the collection.
                message = string.Format(
                     CultureInfo.InvariantCulture,
                     Resources.RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                     channelId,
                     "failed");
                this.LogDtmEvent(LogEventTypeEnum.Error, message);
                throw;
            }
            finally
            {
                ComObjectHelper.ReleaseComObject(channelCollection);
            }

            message = string.Format(
                 CultureInfo.InvariantCulture,
                 Resources.RuntimeFrameResources.CreateCommChannelProxyForChannelId,
                 channelId,
                 "succeeded");
            this.LogDtmEvent(LogEventTypeEnum.Verbose, message);

            return commChannelProxy;
        }

        /// <summary>
        /// Builds proxies for all channels listed in the parameter XML with the same filters as
        /// GetCommChannelByChannelId: the channel must exist, implement IFdtCommunication, and be
        /// of Communication type or implement IFdtChannelSubTopology. Channels that fail are
        /// released and skipped. A DTM without IDtmChannel gets an empty collection.
        /// </summary>
        protected CommChannelProxyCollection CreateCommChannelProxyCollection()
        {
            var commChannelProxyCollection = new CommChannelProxyCollection();
            this.LogDtmEvent(LogEventTypeEnum.Verbose, Resources.FrameProjectResources.DTMProxy042);

            if (!(this.DtmContainerFdt1.Fdt12XDtmObject is IDtmChannel dtmChannel))
            {
                this.LogDtmEvent(LogEventTypeEnum.Verbose, Resources.FrameProjectResources.DTMProxy048);
                var message = string.Format(
                     CultureInfo.InvariantCulture,
                     Resources.RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels,
                     commChannelProxyCollection.Count());
                
                this.LogDtmEvent(LogEventTypeEnum.Verbose, message);
                return commChannelProxyCollection;
            }

#pragma warning disable IDE0017
            IFdtChannelCollection fdtChannelCollection = null;
#pragma warning restore IDE0017
            try
            {
                var finalChannelIds = this.GetChannelIdsFromParameterXml(out var finalPhysicalModelIdRefs);
                fdtChannelCollection = this.GetChannelCollection(dtmChannel);

                for (var i = 0; i < finalChannelIds.Length; i++)
                {
                    var finalChannelId = finalChannelIds[i];
                    // A listed id that the COM collection does not contain is skipped silently.
                    var fdtChannel = this.GetFdtChannel(fdtChannelCollection, finalChannelId);

                    if (fdtChannel == null)
                    {
                        continue;
                    }

                    var pmIdRef = finalPhysicalModelIdRefs[i];
                    
                    if (!(fdtChannel is IFdtCommunication fdtCommunication))
                    {
                        ComObjectHelper.ReleaseComObject(fdtChannel);
                        continue;
                    }

                    var channelTypes = XmlFunctions.GetChannelTypes(pmIdRef);
                    var supportedTypeEndpoint = XmlFunctions.IsChannelType(channelTypes, ChannelTypes.Communication);
                    var implementsSubTopology = fdtChannel is IFdtChannelSubTopology;

                    if (!supportedTypeEndpoint && !implementsSubTopology)
                    {
                        ComObjectHelper.ReleaseComObject(fdtChannel);
                        continue;
                    }

                    var commChannelProxyFdt1 = new CommChannelProxyFdt1(
                             this, fdtCommunication, finalChannelId, pmIdRef, this);
                    try
                    {
                        // A duplicate channel id makes Add fail; it is logged as a warning and the
                        // loop goes on with the next id.
                        commChannelProxyCollection.Add(((ICommChannelProxy)commChannelProxyFdt1).ChannelID, commChannelProxyFdt1);
                    }
                    catch
                    {
                        var error = Resources.FrameProjectResources.DTMProxy009 + ((ICommChannelProxy)commChannelProxyFdt1).ChannelID;
                        this.LogEvent(LogEventTypeEnum.Warning, error);
                    }

                    // Zero means no type flags were found, so the proxy keeps its default type.
                    if (channelTypes != 0)
                    {
                        commChannelProxyFdt1.ChannelType = channelTypes;
                    }
                }
            }
            catch
            {
                // Any other failure is logged and rethrown, so no partial collection is cached.
                this.LogDtmEvent(LogEventTypeEnum.Error, Resources.FrameProjectResources.DTMProxy055);
                throw;
            }
            finally
            {
                ComObjectHelper.ReleaseComObject(fdtChannelCollection);
            }

            var msg = string.Format(
                        CultureInfo.InvariantCulture,
                        Resources.RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels,
                        commChannelProxyCollection.Count());
            this.LogDtmEvent(LogEventTypeEnum.Verbose, msg);

            return commChannelProxyCollection;
        }

        /// <summary>
        /// Builds process channel proxies from the same parameter XML ids. A channel is included
        /// when its type flags contain ProcessValue or when it lacks IFdtCommunication; other
        /// channels are released. A channel with both Communication and ProcessValue types
        /// therefore appears here and among the comm channels.
        /// </summary>
        protected ProcessChannelProxyCollection CreateProcessChannelProxies()
        {
            var processChannels = new ProcessChannelProxyCollection();
            this.LogDtmEvent(LogEventTypeEnum.Verbose, Resources.FrameProjectResources.DTMProxy044);

            if (!(this.DtmContainerFdt1.Fdt12XDtmObject is IDtmChannel dtmChannel))
            {
                this.LogDtmEvent(LogEventTypeEnum.Verbose, Resources.FrameProjectResources.DTMProxy048);
                var msg = string.Format(
                        CultureInfo.InvariantCulture,
                        Resources.FrameProjectResources.DTMProxy045,
                        processChannels.Count());
                this.LogDtmEvent(LogEventTypeEnum.Verbose, msg);
                return processChannels;
            }

#pragma warning disable IDE0017
            IFdtChannelCollection fdtChannelCollection = null;
#pragma warning restore IDE0017

            try
            {
                var finalChannelIds = this.GetChannelIdsFromParameterXml(out var finalPhysicalModelIdRefs);
                fdtChannelCollection = this.GetChannelCollection(dtmChannel);

                for (var i = 0; i < finalChannelIds.Length; i++)
                {
                    var finalChannelId = finalChannelIds[i];
                    var fdtChannel = this.GetFdtChannel(fdtChannelCollection, finalChannelId);

                    if (fdtChannel == null)
                    {
                        continue;
                    }

                    var pmIdRef = finalPhysicalModelIdRefs[i];

                    var channelTypes = XmlFunctions.GetChannelTypes(pmIdRef);
                    var supportedTypeProcess = XmlFunctions.IsChannelType(channelTypes, ChannelTypes.ProcessValue);
                    var implementsCommunication = fdtChannel is IFdtCommunication;

                    if (supportedTypeProcess || !implementsCommunication)
                    {
                        // Process channel proxies get the container itself, unlike comm channel
                        // proxies, which get this proxy.
                        var proc = new ProcessChannelProxy(this.DtmContainerFdt1, fdtChannel, finalChannelId, pmIdRef, this);

                        try
                        {
                            processChannels.Add(proc.ChannelID, proc);
                        }
                        catch
                        {
                            var error = string.Concat(Resources.FrameProjectResources.DTMProxy009, proc.ChannelID);
                            this.LogEvent(LogEventTypeEnum.Warning, error);
                        }

                        if (channelTypes != 0)
                        {
                            proc.ChannelType = channelTypes;
                        }
                    }
                    else
                    {
                        ComObjectHelper.ReleaseComObject(fdtChannel);
                    }
                }
            }
            catch
            {
                // Unlike the comm channel builder, errors are only logged here, so the channels
                // created so far are returned and cached.
                this.LogDtmEvent(LogEventTypeEnum.Error, Resources.FrameProjectResources.DTMProxy056);
            }
            finally
            {
                ComObjectHelper.ReleaseComObject(fdtChannelCollection);
            }

            var message = string.Format(
                    CultureInfo.InvariantCulture, Resources.FrameProjectResources.DTMProxy045, processChannels.Count());

            this.LogDtmEvent(LogEventTypeEnum.Verbose, message);
            return processChannels;
        }

        protected string[] GetChannelIdsFromParameterXml(out string[] physicalModelIdRefs)
        {
            // Both arrays come from one parse of the current parameter XML, so their indexes
            // match.
            return XmlFunctions.GetChannelIdsFromParameterXml(this.DtmContainerFdt1.DtmParameterXml, out physicalModelIdRefs);
        }
        
        /// <summary>
        /// Validates the DTM's status document through the IFdt1Validator resolved from the IoC
        /// container, then reads the first DeviceStatus element in the FDT device namespace. The
        /// text maps case-sensitively: "ok" to ok, "simulation" to simulated, "error" to error,
        /// "notpresent" to notPresent. A missing element or any other text gives None.
        /// </summary>
        protected DeviceStatusEnum GetDeviceStatusFromXml(string xml)
        {
            XmlNamespaceManager nameSpaceManager;
            var result = this.IocContainer.Resolve<IFdt1Validator>(true).
                ValidateXmlDataDocument(xml, out nameSpaceManager);

            // The "fd" prefix is added to the manager returned by validation so the XPath below
            // can name the device namespace.
            nameSpaceManager.AddNamespace("fd", Fdt1Namespaces.FdtDeviceNamespace);
            nameSpaceManager.AddNamespace(Fdt1Namespaces.XsiPrefix, Fdt1Namespaces.XsiNamespace);

            var deviceStatusNode = result.SelectSingleNode("//fd:DeviceStatus", nameSpaceManager)?.InnerText;
            if (deviceStatusNode != null)
            {
                if (deviceStatusNode == "ok")
                {
                    return DeviceStatusEnum.ok;
                }

                if (deviceStatusNode == "simulation")
                {
                    return DeviceStatusEnum.simulated;
                }

                if (deviceStatusNode == "error")
                {
                    return DeviceStatusEnum.error;
                }

                if (deviceStatusNode == "notpresent")
                {
                    return DeviceStatusEnum.notPresent;
                }
            }

            return DeviceStatusEnum.None;
        }

        protected override void OnDtmParameterChanged(object sender, string parameter)
        {
            // Channel infos are dropped only while no channel proxies exist; once the proxies are
            // built, the cached infos are kept across parameter changes.
            if (this.commChannelInfos != null && this.commChannelProxies == null)
            {
                this.commChannelInfos = null;
            }

            base.OnDtmParameterChanged(sender, parameter);
        }

        /// <summary>
        /// Does nothing when no logging aspect is set. Otherwise it reads TAG, which goes through
        /// the container, so it needs an initialized proxy.
        /// </summary>
        protected void LogEvent(LogEventTypeEnum type, string message, params object[] data)
        {
            if (this.EventLoggingAspect == null)
            {
                return;
            }

            var eventArgs = new LogEvent
            {
                Type = type,
                Source = InternalModuleInfo.ModuleName,
                DtmSystemGuiLabel = this.TAG,
                DtmId = this.DTMID,
                Message = message,
                Data = data
            };

            this.EventLoggingAspect.LogEvent(eventArgs);
        }

        /// <summary>
        /// Binds the "dmOut" prefix to the same dtmOut namespace that the bus address XML writers
        /// use as the default namespace, so answer documents can be queried with it.
        /// </summary>
        private static XmlNamespaceManager CreateFdtNamespaceManager(XmlNameTable nameTable)
        {
            var namespaceManager = new XmlNamespaceManager(nameTable);
            namespaceManager.AddNamespace("dmOut", "http://www.sydario.de/fdt/dtmOut/1.2");
            namespaceManager.AddNamespace(Fdt1Namespaces.XsiPrefix, Fdt1Namespaces.XsiNamespace);
            return namespaceManager;
        }

        /// <summary>
        /// Writes a dtmOut document for one child: Result_setBusAddress with an AssertDialog flag,
        /// then ChildDTMParameter with the DTM id as DType, then Buses and Bus carrying the address
        /// string. For example, assertDialog true, id "X" and address "5" give AssertDialog="true",
        /// DType="X" and BusAddress="5".
        /// </summary>
        private static string CreateBusAddressXml(BusAddress busAddress, bool assertDialog, string dtmId)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlWriter = new XmlTextWriter(stringWriter);

            // The declaration says utf-16 because a StringWriter produces a UTF-16 .NET string.
            xmlWriter.WriteRaw("<?xml version=\"1.0\" encoding=\"utf-16\"?>");
            xmlWriter.WriteStartElement("dmOut");

            xmlWriter.WriteAttributeString("xmlns", null, null, "http://www.sydario.de/fdt/dtmOut/1.2");
            xmlWriter.WriteAttributeString("xmlns", Fdt1Namespaces.XsiPrefix, null, Fdt1Namespaces.XsiNamespace);

            xmlWriter.WriteStartElement("Result_setBusAddress");

            if (assertDialog)
            {
                xmlWriter.WriteAttributeString("AssertDialog", "true");
            }
            else
            {
                xmlWriter.WriteAttributeString("AssertDialog", "false");
            }

            xmlWriter.WriteStartElement("ChildDTMParameter");
            xmlWriter.WriteAttributeString("DType", dtmId);

            xmlWriter.WriteStartElement("Buses");
            xmlWriter.WriteStartElement("Bus");
            xmlWriter.WriteAttributeString("BusAddress", busAddress.BusAddressString);

            // The five end calls close Bus, Buses, ChildDTMParameter, Result_setBusAddress and
            // dmOut, in that order.
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();

            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();

            xmlWriter.Close();

            return stringWriter.ToString();
        }

        /// <summary>
        /// Writes one Result_setChildBusAddresses document holding a ChildDTMParameter, Buses and
        /// Bus group for each child. The AssertDialog attribute carries the enum member's name, for
        /// example "HideUiHeader", rather than true or false.
        /// </summary>
        private static string CreateBusAddressXml(ChildBusAddress[] childBusAddresses, ChildBusAddress.ShowUserInterfaceEnum showUserInterface)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlWriter = new XmlTextWriter(stringWriter);

            xmlWriter.WriteRaw("<?xml version=\"1.0\" encoding=\"utf-16\"?>");
            xmlWriter.WriteStartElement("dmOut");
            xmlWriter.WriteAttributeString("xmlns", null, null, "http://www.sydario.de/fdt/dtmOut/1.2");
            xmlWriter.WriteAttributeString("xmlns", Fdt1Namespaces.XsiPrefix, null, Fdt1Namespaces.XsiNamespace);

            xmlWriter.WriteStartElement("Result_setChildBusAddresses");

            xmlWriter.WriteAttributeString("AssertDialog", showUserInterface.ToString());

            for (var i = 0; i < childBusAddresses.Length; i++)
            {
                xmlWriter.WriteStartElement("ChildDTMParameter");
                xmlWriter.WriteAttributeString("DType", childBusAddresses[i].DTMID);

                xmlWriter.WriteStartElement("Buses");
                xmlWriter.WriteStartElement("Bus");
                xmlWriter.WriteAttributeString("BusAddress", childBusAddresses[i].BusAddressString);

                // Three end calls close each child's Bus, Buses and ChildDTMParameter; the two
                // after the loop close the result element and dmOut.
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
            }

            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();

            xmlWriter.Close();

            return stringWriter.ToString();
        }

        /// <summary>
        /// Writes the report file, then builds a detached wrapper element carrying the link text
        /// and the file's display name.
        /// </summary>
        private static XmlNode CreateReportResultWrapper(string fileName, string content, string displayName)
        {
            WriteFileContent(fileName, content);

            var xmlDocReportResultWrapper = new XmlDocument();

            var reportResultWrapperNode = xmlDocReportResultWrapper.CreateElement("reportResultWrapper");
            reportResultWrapperNode.SetAttribute("innerTextSuccessLink", Resources.FrameProjectResources.ClickHere);
            reportResultWrapperNode.SetAttribute("fileInfoOrStream", displayName);

            return reportResultWrapperNode;

        }

        private static void WriteFileContent(string fileName, string content)
        {
            // DirectoryInfo.Create does nothing when the directory already exists, and
            // WriteAllText replaces any earlier file of the same name.
            var directoryOfFile = new DirectoryInfo(Path.GetDirectoryName(fileName));
            directoryOfFile.Create();
            File.WriteAllText(fileName, content);
        }

        /// <summary>
        /// Copies the container's channel infos and fills in protocols for those that report none,
        /// taking them from the matching channel proxy. This reads CommChannels, so it builds the
        /// channel proxy collection as a side effect.
        /// </summary>
        private ReadOnlyCollection<CommChannelInfo> CreateCommChannelInfos()
        {
            var augmentedCommChannelInfosXml = new List<CommChannelInfo>(this.DtmContainerFdt1.CommChannelInfos);

            foreach (var commChannelInfo in augmentedCommChannelInfosXml.Where(
                 commChannelInfo => commChannelInfo.SupportedProtocols == null || commChannelInfo.SupportedProtocols.Count == 0))
            {
                ReadSupportedProtocols(commChannelInfo);
            }

            return augmentedCommChannelInfosXml.AsReadOnly();
        }

        private void ReadSupportedProtocols(CommChannelInfo commChannelInfo)
        {
            try
            {
                // A channel id missing from the proxy collection, or any other failure, is only
                // logged, and that info keeps its empty protocol list.
                var commChannelProxy = this.CommChannels[commChannelInfo.Id];

                var supportedProtocols = new List<BusProtocol>();

                supportedProtocols.AddRange(commChannelProxy.SupportedProtocols);
                                               
                commChannelInfo.SupportedProtocols = supportedProtocols;
            }
            catch (Exception ex)
            {
                var message = string.Format("Could not create channel proxy for {0}. Exception: {1}", commChannelInfo.Id, ex.Message);
                this.LogEvent(LogEventTypeEnum.Exception, message);
            }
        }

        /// <summary>
        /// Loads each child DTM whose type is module through the container manager and creates its
        /// proxy with CreateDtmModuleProxyCore. Children of other types are skipped. A DTM missing
        /// from the topology adds nothing.
        /// </summary>
        private void CreateDtmModules(ModuleProxyCollection proxies)
        {
            var nodes = this.topology.AllNodes;

            ITopologyNode node = null;

            if (nodes.Contains(this.DTMID))
            {
                node = nodes[this.DTMID];
            }

            if (node == null)
            {
                return;
            }

            var childNodes = node.ChildNodes;
            var ctrMan = ((DtmListItemFdt1)this.dtmRuntimeDtmList[this.DTMID]).ContainerManager;

            foreach (var cn in childNodes)
            {
                var item = (DtmListItemFdt1)this.dtmRuntimeDtmList[cn.NodeID];
                
                if (item.DTMTypeInfo.DTMType != DtmCategory.module)
                {
                    continue;
                }

                // The load handle is released after Initialize, as in CreateBtmProxyCollection.
                using (var handle = ctrMan.LoadDtm(item.SystemTag))
                {
                    var dtm = this.CreateDtmModuleProxyCore();
                    dtm.Initialize((IDtmContainerFdt1)handle.DtmContainer, item.SystemTag, this.dtmRuntimeDtmList, this.dtmRuntimeDtmList.Topology);
                    proxies.Add(item.DTMID, dtm);
                }
            }
        }
        
        /// <summary>
        /// Adds an InternalModuleProxy for each DtmModule element under the Dtm ParameterNode of
        /// the parameter XML, keyed by its id attribute. An element without that attribute gets the
        /// empty string as its id.
        /// </summary>
        private void CreateInternalModules(ModuleProxyCollection proxies)
        {
            var parameterXml = this.DtmContainerFdt1.DtmParameterXml;

            var xmlDocument = new XmlDocument();

            var namespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            namespaceManager.AddNamespace(Fdt1Namespaces.FdtPrefix, Fdt1Namespaces.FdtNamespace);
            namespaceManager.AddNamespace(Fdt1Namespaces.XsiPrefix, Fdt1Namespaces.XsiNamespace);
            xmlDocument.LoadXml(parameterXml);
            var modules = xmlDocument.SelectNodes("//fd:Dtm/fd:ParameterNode/fd:DtmModule", namespaceManager);

            if (modules == null || modules.Count == 0)
            {
                return;
            }

            foreach (var m in modules)
            {
                if (!(m is XmlElement element))
                {
                    continue;
                }

                var dtmModuleID = element.GetAttribute("id");
                var proxy = new InternalModuleProxy(this, dtmModuleID, this);

                try
                {
                    // A duplicate module id makes Add fail; it is logged as a warning and the
                    // remaining modules are still added.
                    proxies.Add(dtmModuleID, proxy);
                }
                catch
                {
                    var errorMsg = Resources.FrameProjectResources.DTMProxy008 + dtmModuleID;
                    this.LogEvent(LogEventTypeEnum.Warning, errorMsg);
                }
            }
        }
        
        private void PrepareAndThrowInvalidConfigurationException(string answerXml)
        {
            var errorInfo = new List<DTMAddressSettingException.AddressSettingErrorInfo>();  

            var xmlDoc = new XmlDocument();
            var namespaceManager = CreateFdtNamespaceManager(xmlDoc.NameTable);

            xmlDoc.LoadXml(answerXml);

            var dmOut = xmlDoc.SelectSingleNode("dmOut:dmOut", namespaceManager);

            // The default stays "OK" when the answer carries no Answer element.
            var result = "OK";

            var resultNode = dmOut.SelectSingleNode("dmOut:Answer", namespaceManager);
            if (resultNode != null)
            {
                result = resultNode.InnerText;
            }

            if (result.Equals("OK"))
            {
                return;
            }

            var message = string.Empty;
            var detailedMessage = dmOut.SelectSingleNode("dmOut:Answer/dmOut:Addition/@value", namespaceManager);
            if (detailedMessage != null)
            {
                message = detailedMessage.Value;
            }

            // For example, an Answer of "Error" with two entries, one "OK" and one "Busy", yields
            // a single error info for the "Busy" entry.
            var messages = xmlDoc.SelectNodes("//dmOut:AnswerEntry", namespaceManager);

            if (messages != null && messages.Count > 0)
            {
                foreach (var msg in messages)
                {
                    var currentMsgNode = ((XmlNode)msg).Attributes["PrimaryMessage"];

                    if (currentMsgNode == null || currentMsgNode.Value == "OK")
                    {
                        continue;
                    }

                    var nodeDetailed = string.Empty;
                    var nodeDetAttr = ((XmlNode)msg).Attributes["Details"];
                    if (nodeDetAttr != null)
                    {
                        nodeDetailed = nodeDetAttr.Value;
                    }

                    // The DType attribute names the child DTM the entry refers to.
                    var node = ((XmlNode)msg).Attributes["DType"].Value;

                    var errInfo = new DTMAddressSettingException.AddressSettingErrorInfo(
                             currentMsgNode.Value, nodeDetailed, node);
                    errorInfo.Add(errInfo);
                }
            }

            var error = errorInfo.ToArray();
            throw new DTMAddressSettingException(this, this.DTMID, message, error);
        }

        /// <summary>
        /// Flattens the report tree into executable reports and checks whether one has the given
        /// id. For example, a group holding report 3 and a nested group with report 7 gives [3, 7],
        /// so 7 is valid and 5 is not.
        /// </summary>
        private bool IsReportIdValid(int reportId)
        {
            var id = reportId;

            var list = new List<ExecutableReport>();

            foreach (var reportItem in this.AvailableReports.AvailableReports)
            {
                this.AddToX(reportItem, list);
            }

            return list.Exists(report => report.ReportId == id);
        }

        /// <summary>
        /// Executable reports are collected, groups are walked recursively, and any other item type
        /// is ignored.
        /// </summary>
        private void AddToX(ReportItem item, IList<ExecutableReport> reports)
        {
            var executableReport = item as ExecutableReport;
            if (executableReport != null)
            {
                reports.Add(executableReport);
                return;
            }

            var reportGroup = item as ReportGroup;

            if (reportGroup == null)
            {
                return;
            }

            foreach (var current in reportGroup.ReportItems)
            {
                this.AddToX(current, reports);
            }
        }

        /// <summary>
        /// Parses the documentation XML. isReportContained is set when HTMLContent exists and its
        /// inner XML is longer than ten characters. An XsltContent child of HTMLContent is detached
        /// from the document and returned. Malformed XML returns null with isReportContained false.
        /// </summary>
        private XmlNode GetXmlNodeString(string xml, out bool isReportContained)
        {
            var document = new XmlDocument();
                                  
            try
            {
                document.LoadXml(xml);
                var namespaceManager = new XmlNamespaceManager(document.NameTable);
                namespaceManager.AddNamespace("dmOut", "http://www.sydario.de/fdt/dtmOut/1.2");
                namespaceManager.AddNamespace(Fdt1Namespaces.XsiPrefix, Fdt1Namespaces.XsiNamespace);
                namespaceManager.AddNamespace("dlg", "http://www.fdt-jip.org/FdtDialogs/Result/1.2");
                isReportContained = false;

                var xmlNode = document.SelectSingleNode("dmOut:dmOut/dmOut:Result_getReport/dlg:HTMLContent", namespaceManager);
                if (xmlNode != null)
                {
                    var innerXml = xmlNode.InnerXml;
                    // For example, inner XML of "<a>b</a>" has eight characters, so it does not
                    // count as a contained report.
                    isReportContained = innerXml.Length > 10;
                }

                var node = document.SelectSingleNode("dmOut:dmOut/dmOut:Result_getReport/dlg:HTMLContent/dlg:XsltContent", namespaceManager);
                if (node != null && node.ParentNode != null)
                {
                    node = node.ParentNode.RemoveChild(node);
                }

                return node;
            }
            catch (XmlException)
            {
                isReportContained = false;
                return null;
            }
        }

        /// <summary>
        /// Fetches the documentation for the report id and takes one of two paths. With the default
        /// stylesheet and HTML content present, the DTM's own stylesheet renders the content, and
        /// the full path of the written file is returned. Otherwise the given XSLT transforms the
        /// extracted XsltContent node, or the whole document when there is none, and only the file
        /// name is returned.
        /// </summary>
        private string GetReportInternal(int reportId, Uri targetDirectory, XslTransform transform, bool isDefaultXsl)
        {
            var xmlContent = this.DtmContainerFdt1.GetDocumentation(reportId.ToString(CultureInfo.InvariantCulture));

            bool isReportContainedInXmlContent;
            var xsltNode = this.GetXmlNodeString(xmlContent, out isReportContainedInXmlContent);

            // The non-short-circuit & evaluates both flags; the result is the same as with &&.
            if (isReportContainedInXmlContent & isDefaultXsl)
            {
                try
                {
                    // A 64-bit process with a surrogate controller lets the surrogate apply the
                    // stylesheet; every other case uses MSXML in this process.
                    if (EnvironmentHelper.Is64BitProcess && this.DtmContainerFdt1.SurrogateController != null)
                    {
                        xmlContent = this.DtmContainerFdt1.SurrogateController.ApplyPrivateStyleSheet(xmlContent);
                    }
                    else
                    {
                        xmlContent = this.TransformMSXml(xmlContent);
                    }
                }
                catch (Exception ex)
                {
                    throw new RuntimeFrameException(this, "Error rendering report using default.xsl", ex);
                }

                // For report 4 and DTMID "abc" this gives "Report4_abc_HTMLResult.htm".
                var htmlResultsFileName = string.Concat(
                         "Report", reportId, "_", this.DTMID, "_HTMLResult.htm");

                var htmlResultsFileNameLocalPath = Path.Combine(targetDirectory.LocalPath, htmlResultsFileName);
                // Any '|' in the local path is replaced by the directory separator before the file
                // is written.
                var fileInfoOrStream = htmlResultsFileNameLocalPath.Replace(
                         "|", Path.DirectorySeparatorChar.ToString()); 

                CreateReportResultWrapper(fileInfoOrStream, xmlContent, htmlResultsFileName);
                return fileInfoOrStream;
            }

            var stringBuilder = new StringBuilder();
            if (xsltNode != null)
            {
                xmlContent = xsltNode.OuterXml;
            }

            try
            {
                var xmlDocument = new XmlDocument();
                xmlDocument.LoadXml(xmlContent);

                using (var stringWriter = new StringWriter(stringBuilder, CultureInfo.InvariantCulture))
                {
                    transform.Transform(xmlDocument.CreateNavigator(), null, stringWriter, null);
                }
            }
            catch (XmlException ex)
            {
                // Malformed XML is only logged, so the transform output stays empty and an empty
                // result file is written.
                this.LogEvent(LogEventTypeEnum.Exception, "Error getting report, Exception: {0}", ex.Message);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, "Error rendering xml report with xslt.", ex);
            }

            // This path names files differently, e.g. "Reportabc4_HTMLResult.htm" for report 4 and
            // DTMID "abc".
            var resultsFileName = string.Concat("Report", this.DTMID, reportId, "_HTMLResult.htm");

            var resultsFileNameLocalPath = Path.Combine(targetDirectory.LocalPath, resultsFileName);

            var result = stringBuilder.ToString();

            if (isDefaultXsl)
            {
                result = EmbedExternalStyleIntoDocument(stringBuilder.ToString());
            }

            try
            {
                File.WriteAllText(resultsFileNameLocalPath, result);
            }
            catch (Exception ex)
            {
                // A failed write is reported as a bad targetDirectory argument.
                throw new ArgumentException("Error writing report file", "targetDirectory", ex);
            }

            return resultsFileName;
        }

        /// <summary>
        /// Applies the stylesheet that the DTM embeds in its own documentation, using MSXML with
        /// validation, async loading and external resolution switched off. The first element child
        /// of the HTMLContent element is loaded as the stylesheet, HTMLContent is removed from the
        /// document, and the transform output is read from a COM stream. When no stylesheet element
        /// is found, the input comes back unchanged.
        /// </summary>
        private string TransformMSXml(string input)
        {
            var xmlDoc = new FreeThreadedDOMDocumentClass();

            xmlDoc.validateOnParse = false;
            xmlDoc.async = false;
            xmlDoc.resolveExternals = false;

            xmlDoc.loadXML(input);

            xmlDoc.setProperty("SelectionNamespaces", "xmlns:dlg='" + Fdt1Namespaces.FdtResultNamespace + "'");
            
            var XsltNode = xmlDoc.selectSingleNode("dlg:HTMLContent") as IXMLDOMElement;
            IXMLDOMNode innerXSLnode = null;
            if (XsltNode != null)
            {
                var childNode = XsltNode.firstChild;
                // Skips text, comment and other non-element children until the first element or
                // the end of the list.
                do
                {
                    if (childNode != null && childNode.nodeType == DOMNodeType.NODE_ELEMENT)
                    {
                        innerXSLnode = childNode;
                    }
                    else
                    {
                        if (childNode != null)
                        {
                            childNode = childNode.nextSibling;
                        }
                    }
                }
                while (!(childNode == null || innerXSLnode != null));
            }

            if (innerXSLnode != null)
            {
                var styleSheetDocument = new FreeThreadedDOMDocumentClass();
                styleSheetDocument.validateOnParse = false;
                styleSheetDocument.async = false;
                styleSheetDocument.resolveExternals = false;

                styleSheetDocument.loadXML(innerXSLnode.xml);

                XsltNode.parentNode.removeChild(XsltNode);

                var templates = new XSLTemplateClass();
                templates.stylesheet = styleSheetDocument;

                var processor = templates.createProcessor();

                processor.input = xmlDoc;

                // The transform writes into an in-memory COM stream, whose bytes are read back
                // below.
                var streamOut = new UComStream(0);

                processor.output = streamOut;

                processor.transform();

                var inBytes = streamOut.ToArray();

                // The stream bytes are decoded as UTF-16 little-endian, the .NET Unicode encoding.
                input = Encoding.Unicode.GetString(inBytes);
            }

            return input;
        }

        /// <summary>
        /// Prepares HTML produced with the default stylesheet. Empty input becomes a fixed page
        /// holding the default style text and a no-result message. Otherwise lowercase style tags
        /// are removed, and a STYLE block and, when missing, a META content-type tag are placed
        /// before the closing head tag. All checks are ordinal and case-sensitive.
        /// </summary>
        private static string EmbedExternalStyleIntoDocument(string html)
        {
            var tempstring = "ESPERANTO_SupaDupaStyleHACK_VerySavvyHandling2801";

            if (string.IsNullOrEmpty(html))
            {
                return @"<HTML><HEAD><META http-equiv=""Content-Type"" content= ""text/html; charset=UTF-16""><STYLE>" + tempstring + "</STYLE></HEAD><BODY><H5>NO REPORT RESULT FOUND!</H5></BODY></HTML>";
            }

            if (html.Contains("</style>") && html.IndexOf("</style>", StringComparison.Ordinal) < html.IndexOf("</head>", StringComparison.Ordinal))
            {
                // When a lowercase closing style tag comes before the closing head tag, the text
                // after its '>' up to the next '>' replaces the default style text.
                var istart = html.IndexOf(
                     ">", html.IndexOf("</style>", StringComparison.Ordinal), StringComparison.Ordinal);

                var iend = html.IndexOf(">", istart + 1, StringComparison.Ordinal);

                tempstring = html.Substring(istart + 1, iend - istart - 1);
            }

            // Only lowercase tags are removed; uppercase STYLE tags in the input are left as they
            // are.
            html = html.Replace("<style>", string.Empty);
            html = html.Replace("</style>", string.Empty);
            html = html.Replace("< /body>", string.Empty);

            if (!html.Contains("</head>"))
            {
                html = html.Insert(html.IndexOf("</head>", StringComparison.Ordinal) + 1, "</head>");
                html = html.Insert(html.Length, "</html>");
            }

            if (!html.Contains("<style>"))
            {
                // The closing head tag is present here (added above when missing), so the style
                // goes in just before it.
                var insertStyle = html.IndexOf("</head>", StringComparison.Ordinal);
                html = html.Insert(insertStyle, "<STYLE>" + tempstring + "</STYLE>");
            }

            // The check looks only for uppercase "<META"; when none is found, the tag goes before
            // the closing head tag and body and html closing tags are appended.
            if (!html.Contains("<META"))
            {
                html = html.Insert(
                     html.IndexOf("</head>", StringComparison.Ordinal),
                     @"<META http-equiv=""Content-Type"" content=""text/html; charset=UTF-16"">");

                html = html.Insert(html.Length, @"<BODY></BODY></HTML>");
            }

            return html;
        }

        private void LogDtmEvent(LogEventTypeEnum type, string message, params object[] data)
        {
            // All DTM-scoped logging goes through the container, so it fails once Dispose has set
            // the container to null.
            this.DtmContainerFdt1.LogDtmEvent(type, message, data);
        }
    }
}
