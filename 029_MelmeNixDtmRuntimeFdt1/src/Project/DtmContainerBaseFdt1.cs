/*
 * Adapts an FDT 1.x DTM object (Fdt12XDtmObject) to the runtime's container model: it receives the
 * DTM's callbacks and manages its parameter XML, tag and bus addresses. Most callback interfaces
 * are virtual methods that only log and return a fixed default, for subclasses to override.
 * Topology calls are routed through private helpers to a DtmTopologyCallbackManager or a
 * DtmReferenceRegister under a ReferenceHolder. Parameter data flows through a timestamped cache:
 * UpdateCachedDtmParametersXml reads and validates the DTM's parameters and then refreshes device
 * type info, bus addresses and tag. GetDtmParametersXml reads the cache, and SetDtmParametersXml
 * writes to the DTM and reloads the cache.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using MelmeNix.DtmRuntime;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Linq;
    using MelmeNix.DtmInterop;
    using MelmeNix.DtmRuntime.Data;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities;
    using FdtCategories = MelmeNix.Runtime.Utilities.FdtCategories;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using System.Xml;
    using System.Xml.XPath;
    using Ralronex.Fdt100;
    using MelmeNix.DtmRuntime.Fdt1.Project.Internal;

    /// <summary>
    /// Concrete subclasses must supply ValidateXmlData, which parses and validates XML and returns
    /// its namespace manager. The constructor casts this to DtmContainerFdt1, so a subclass that
    /// does not derive from DtmContainerFdt1 fails with an InvalidCastException during
    /// construction.
    /// </summary>
    abstract internal class DtmContainerBaseFdt1 : DtmContainerBase, IFdtContainer, IDtmAuditTrailEvents, IDtmEvents, IDtmEvents2, IDtmRedundancyEvents,
        IDtmScanEvents, IDtmSingleDeviceDataAccessEvents, IDtmSingleInstanceDataAccessEvents, IFdtActiveX, IFdtActiveX2, IFdtBtmTopology, IFdtBulkData, IFdtDialog,
        IFdtTopology
    {

        /// <summary>
        /// Read once in the constructor from the "ProtectDtmTag" setting, defaulting to true. When
        /// false, UpdateCachedDtmParametersXml returns before re-deriving the tag from the
        /// parameter XML, so a tag set through SetDtmTag is not overwritten by a later cache
        /// refresh.
        /// </summary>
        private readonly bool _protectDtmTag;

        /// <summary>
        /// Holds the last parameter XML read from or written for the DTM. The constructor sets it
        /// to an empty string, and GetDtmParametersXml treats empty as "not loaded yet" and
        /// triggers a refresh. Its Timestamp is what DtmParameterXmlTimestamp exposes.
        /// </summary>
        private readonly WithTimestamp<string> _cachedDtmParametersXml = new WithTimestamp<string>(null);

        /// <summary>
        /// Serves the IFdtBulkData path queries. When it is null, the explicit implementations
        /// return the system temp path instead.
        /// </summary>
        private IFdtBulkData _fdtBulkData;

        /// <summary>
        /// Backs every topology call except the system-tag lookups. Each private topology helper
        /// checks it for null, logs DTMContainerBase035 and returns a neutral default (null, false
        /// or an empty string) instead of throwing.
        /// </summary>
        private DtmTopologyCallbackManager _fdtTopology;
        /// <summary>
        /// Holds DTMs that this container handed out by system tag. They are released one at a time
        /// through ReleaseDtmForSystemTag, or all at once by the finalizer.
        /// </summary>
        private DtmReferenceRegister _dtmReferenceRegister;

        /// <summary>
        /// Set by each UpdateCachedDtmParametersXml to whether the DTM returned non-empty parameter
        /// XML. For device DTMs, SetDtmParametersXml calls SetParameters only while this is true.
        /// Because it starts false, writes made before the first successful read only refresh the
        /// cache.
        /// </summary>
        private bool _dtmSupportsParameterization = false;

        /// <summary>
        /// Filled on first use by the Fdt1Validator property. It is not resolved in the
        /// constructor.
        /// </summary>
        private IFdt1Validator _fdt1Validator = null;

        //IFdtContainer

        private DtmContainerState _dtmContainerState;
        /// <summary>
        /// Set by the owner of a scan request and invoked from IDtmScanEvents.OnScanResponse. It
        /// stays null until someone assigns it, and the callback then does nothing.
        /// </summary>
        private DTMScanEventHandler _scanResponse;
        /// <summary>
        /// Invoked from OnScanHardwareResponse under the same null check and exception logging as
        /// ScanResponse.
        /// </summary>
        private DTMScanEventHandler _scanHardwareResponse;
        /// <summary>
        /// Internal state-machine position. It starts at DTM_SM_SYS_UNINITIALIZED and is changed
        /// only through the public DtmState setter.
        /// </summary>
        private MelmeNix.Runtime.DTMStateMachineEnum _dtmState;
        /// <summary>
        /// State reported to the outside. It starts at DTM_ES_UNKNOWN.
        /// </summary>
        private MelmeNix.Runtime.DTMStateEnum _externalDtmState;

        private IDtmContainerManagerFdt1 _dtmContainerManagerFdt1;

        /// <summary>
        /// The order of steps matters. The manager must be stored first because Environment and
        /// FrameProject are read from it. The topology manager and the reference register both
        /// receive the frame project's objects. Base settings must already be usable when
        /// ProtectDtmTag is read.
        /// </summary>
        protected DtmContainerBaseFdt1(IBaseAspects aspects)
            : base(aspects)
        {
            this.SetDtmContainerManagerFdt1(IocContainer.Resolve<IDtmContainerManagerFdt1>(true));
            this.Environment = DtmContainerManagerFdt1.Environment;

            this.DtmState = DTMStateMachineEnum.DTM_SM_SYS_UNINITIALIZED;
            this.ExternalDtmState = DTMStateEnum.DTM_ES_UNKNOWN;

            // An empty value, not null, so that the first GetDtmParametersXml finds IsNullOrEmpty
            // true and loads the parameters from the DTM.
            this._cachedDtmParametersXml.Value = string.Empty;

            this._protectDtmTag = this.Settings.GetSetting("ProtectDtmTag", true);

            // The bulk data manager receives this container, so its path queries can use this
            // container's data.
            this._fdtBulkData = new Fdt1DtmBulkdataManager(this);

            IDtmRuntimeProject frameProject = this.DtmContainerManagerFdt1.FrameProject;
            this._fdtTopology = new DtmTopologyCallbackManager(this, frameProject);

            // The register is built for this container and the frame project's container manager,
            // which it needs to resolve DTMs by system tag.
            this._dtmReferenceRegister = new DtmReferenceRegister((DtmContainerFdt1)this, frameProject.DtmContainerManager);
        }

        /// <summary>
        /// Releases any DTMs still registered when the container is collected without an earlier
        /// ReleaseAllDtms. Every exception is swallowed, because an exception escaping a .NET
        /// finalizer ends the process.
        /// </summary>
        ~DtmContainerBaseFdt1()
        {
            //clean up in case that the DTM Container Manager has crashed without calling ReleaseAllDtms to free ressources
            try
            {
                this._dtmReferenceRegister.ReleaseAllDtms();
            }
            catch (Exception)
            {
                //OK
            }
        }

        // Base class DtmContainerBase

        public abstract System.Xml.XmlDocument ValidateXmlData(string xmlData, out System.Xml.XmlNamespaceManager xmlNsMgr);

        // Derived Class DtmContainerBaseFdt1

        public DtmContainerState DtmContainerState
        {
            get
            {
                return _dtmContainerState;
            }
            protected set
            {
                _dtmContainerState = value;
            }
        }

        /// <summary>
        /// Selects between the block (IBtm...) and device (IDtm...) FDT interfaces in the
        /// parameter, information and bus address code below. It is true only when the active
        /// device type's DTMType is Btm.
        /// </summary>
        internal bool IsBlockDevice
        {
            get
            {
                Fdt.Dtm.DtmCategory type = this.DtmData.DeviceTypeInfo.DTMType;
                return type == Fdt.Dtm.DtmCategory.Btm;
            }
        }

        /// <summary>
        /// Resolved from the IoC container on the first get and reused afterwards.
        /// UpdateCachedDtmParametersXml uses it to validate parameter XML read from the DTM.
        /// </summary>
        protected IFdt1Validator Fdt1Validator
        {
            get
            {
                if (null == _fdt1Validator)
                {
                    _fdt1Validator = IocContainer.Resolve<IFdt1Validator>(true);
                }
                return _fdt1Validator;
            }
        }

        /// <summary>
        /// Used only by GetBusAddress. When no bus addresses are found, a master DTM gets one empty
        /// placeholder address, while other DTM types get an exception.
        /// </summary>
        private bool IsMasterDtm()
        {
            Fdt.Dtm.DtmCategory type = this.DtmData.DeviceTypeInfo.DTMType;
            return type == Fdt.Dtm.DtmCategory.Master;
        }

        //IFdtContainer
        internal DTMScanEventHandler ScanResponse
        {
            get
            {
                return _scanResponse;
            }
            set
            {
                _scanResponse = value;
            }
        }

        internal DTMScanEventHandler ScanHardwareResponse
        {
            get
            {
                return _scanHardwareResponse;
            }
            set
            {
                _scanHardwareResponse = value;
            }
        }

        public MelmeNix.Runtime.DTMStateMachineEnum DtmState
        {
            get
            {
                return _dtmState;
            }
            set
            {
                _dtmState = value;
            }
        }

        public MelmeNix.Runtime.DTMStateEnum ExternalDtmState
        {
            get
            {
                return _externalDtmState;
            }
            set
            {
                _externalDtmState = value;
            }
        }

        /// <summary>
        /// Exposes the cache's timestamp, so callers can tell whether the parameter XML has been
        /// replaced since they last read it.
        /// </summary>
        internal long DtmParameterXmlTimestamp
        {
            get
            {
                return this._cachedDtmParametersXml.Timestamp;
            }
        }

        /// <summary>
        /// Not read or written anywhere in this class. Subclasses set and use it.
        /// </summary>
        protected MelmeNix.Runtime.DataAccessModeEnum DataAccessMode{ get; set; }

        protected IDtmContainerManagerFdt1 DtmContainerManagerFdt1
        {
            get
            {
                return this._dtmContainerManagerFdt1;
            }
        }

        /// <summary>
        /// Private setter. The constructor is its only caller, so the manager is fixed for the
        /// container's lifetime.
        /// </summary>
        private void SetDtmContainerManagerFdt1(IDtmContainerManagerFdt1 value)
        {
            this._dtmContainerManagerFdt1 = value;
        }

        /// <summary>
        /// The wrapped FDT 1.x DTM COM object. The methods here cast it to optional interfaces such
        /// as IDtmParameter, IBtmParameter, IDtmInformation and IDtm2, and treat a failed cast as
        /// "not supported".
        /// </summary>
        public Ralronex.Fdt100.IDtm Fdt12XDtmObject { get; protected set; }

        protected MelmeNix.DtmRuntime.Data.IDtmDataFdt1 DtmDataFdt1 { get; set; }

        protected System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>
        /// This method can be overridden to return a path to the location of the XML schema definition files for the DTM data format.
        /// </summary>
        /// <returns>the path to the location of the XML schema definition files</returns>
        public virtual string GetXmlSchemaPath()
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase049);
            // Null or empty settings give an empty string. Otherwise the path is returned with
            // exactly one trailing separator added when missing. For example, "schemas" becomes
            // "schemas\" on Windows, and "schemas\" is returned unchanged.
            string xmlSchemaFilePath = base.Settings.FdtXmlSchemaPath;
            if (string.IsNullOrEmpty(xmlSchemaFilePath))
            {
                return string.Empty;
            }

            try
            {
                if (!xmlSchemaFilePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString(), StringComparison.OrdinalIgnoreCase))
                {
                    xmlSchemaFilePath += System.IO.Path.DirectorySeparatorChar;
                }

                return xmlSchemaFilePath;
            }
            catch (Exception ex)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase050 + DtmContainerResources.BlankString + ex.Message, ex);
            }

            return string.Empty;
        }

        //IFdtBulkData
        public virtual bool LockDataSet(string xmlSchemaIdentifier)
        {
            // Default bulk data handlers for subclasses. LockDataSet, UnlockDataSet and
            // SaveRequest only log and report success, and no locking or saving happens here.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase045);
            return true;
        }

        public virtual bool UnlockDataSet(string xmlSchemaIdentifier)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase046);
            return true;
        }

        public virtual bool SaveRequest(string xmlSchemaIdentifier)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase047);
            return true;
        }

        /// <summary>
        /// Interface calls through IDtmScanEvents reach the explicit IDtmScanEvents.OnScanResponse
        /// below, not this method, because an explicit implementation takes precedence for
        /// interface dispatch. This overload runs only when called on the class type.
        /// </summary>
        public virtual void OnScanResponse(string dtmId, string scanResultXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase088);
        }

        public virtual void OnParameterChanged(string systemTag, string dtmId)
        {
            // The system tag is compared with this container's DtmId, ignoring case. A mismatch is
            // only logged, and the cache is refreshed in either case.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase001);

            if (!this.DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, LogData.Parameters, base.DtmData.DeviceTypeInfo.Name);
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, message);
            }

            // Reloads the parameters from the DTM. As a result, device type info, bus addresses
            // and (when protected) the tag are also re-derived and may raise change events.
            UpdateCachedDtmParametersXml();
        }

        //IDtmEvents
        public virtual void OnErrorMessage(string dtmId, string dtmErrorData)
        {
            // This handler and the event handlers that follow, up to OnStateChanged, only log in
            // this class. Subclasses override them to react to DTM events.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase002, dtmErrorData);
        }

        public virtual void OnProgress(string dtmId, string progressInfoXml, short percentProgress, bool allowCancel)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase003);
        }

        public virtual void OnUploadFinished(string dtmId, bool successful)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase004);
        }

        public virtual void OnDownloadFinished(string dtmId, bool successful)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase005);
        }

        public virtual void OnApplicationClosed(string dtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase006);
        }

        public virtual void OnFunctionChanged(string functionName)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase007);
        }

        public virtual void OnChannelFunctionChanged(string dtmId, string functionInformationXML)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase008);
        }

        public virtual void OnPrint(string dtmId, string printInformationXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase009);
        }

        public virtual void OnNavigation(string communicationApplicationIdentifier)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase010);
        }

        public virtual void OnOnlineStateChanged(string xmlData, bool onlineState)
        {
            // Formatted with the invariant culture, so the boolean always appears as True or False
            // whatever the current UI culture is.
            string onlineStateMessage = string.Format(System.Globalization.CultureInfo.InvariantCulture, DtmContainerResources.DTMContainerBase011, onlineState);
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, onlineStateMessage);
        }

        public virtual void OnPreparedToRelease(string dtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase012);
        }

        public virtual void OnPreparedToReleaseCommunication (string dtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase014);
        }

        public virtual void OnInvokedFunctionFinished(string dtmId, bool identifyNumber)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase015);

            // Only a false result is escalated to a warning. A true result leaves just the debug
            // entry.
            if (!identifyNumber)
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warn, DtmContainerResources.IDtmEventsOnInvokedFunctionFinishedReturnedFalse);
        }


        // IDtmEvents2
        public virtual void OnStateChanged(string dtmIds, string dtmStateXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase075);
        }

        //IDtmScanEvents
        void IDtmScanEvents.OnScanResponse(string dtmId, string scanResultXml)
        {
            try
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase016);

                // The handler is copied to a local before the null check, so a concurrent change
                // of ScanResponse cannot turn the checked value into a null call. Exceptions from
                // the handler are logged and not passed back to the calling DTM.
                DTMScanEventHandler scanCallback = this.ScanResponse;
                if (scanCallback != null)
                {
                    scanCallback(this, dtmId, scanResultXml);
                }
            }
            catch (Exception ex)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, ex.Message, ex);
            }
        }

        public virtual void OnScanHardwareResponse(string dtmId, string scanResultXml)
        {
            // Unlike the scan response above, the debug log happens outside the try, so only
            // handler failures are caught and logged.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase079);

            try
            {
                DTMScanEventHandler scanCallback = this.ScanHardwareResponse;
                if (scanCallback != null)
                {
                    scanCallback(this, dtmId, scanResultXml);
                }
            }
            catch (Exception ex)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, ex.Message, ex);
            }
        }

        // IFdtDialog

        public virtual string UserDialog(string dtmId, string xmlDialogMessage)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase017);
            // Default dialog answer is an empty string. No dialog is shown unless a subclass
            // overrides this.
            return string.Empty;
        }

        // IFdtActiveX
        public virtual bool OpenActiveXControlRequest(string dtmId, string guiInformationXml)
        {
            // The ActiveX open and close requests here and below report acceptance (true) without
            // opening or closing anything.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase018);
            return true;
        }

        public virtual bool CloseActiveXControlRequest(string dtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase019);
            return true;
        }

        public virtual bool OpenDialogActiveXControlRequest(string dtmId, string dialogWindowXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase058);
            return true;
        }

        // IFdtActiveX2
        public virtual bool OpenChannelActiveXControlRequest(string dtmId, string guiInformationXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase076);
            return true;
        }

        public virtual bool CloseChannelActiveXControlRequest(string dtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase077);
            return true;
        }

        public virtual bool OpenDialogChannelActiveXControlRequest(string dtmId, string dialogInformationXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase078);
            return true;
        }

        // IFdtBulkData
        string IFdtBulkData.GetInstanceRelatedPath(string instanceId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase021);
            // The field is assigned in the constructor, so the temp path is returned only when a
            // subclass or later code has cleared it.
            if (_fdtBulkData is null)
            {
                return System.IO.Path.GetTempPath();
            }
            else
            {
                return this._fdtBulkData.GetInstanceRelatedPath(instanceId);

            }
        }

        string IFdtBulkData.GetProjectRelatedPath(string projectIdentifier)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase020);
            if (_fdtBulkData is null)
            {
                return System.IO.Path.GetTempPath();
            }
            else
            {
                return this._fdtBulkData.GetProjectRelatedPath(projectIdentifier);
            }

        }

        //IDtmAuditTrailEvents
        public virtual bool OnStartTransaction(string dtmId)
        {
            // Audit trail transactions are accepted by default. Starting is logged at Debug level.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase022);
            return true;
        }

        public virtual void OnAuditTrailEvent(string applicationData, string dtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase023);
        }

        public virtual bool OnEndTransaction(string dtmId)
        {
            // Ending a transaction is logged at Warn level and still reports success.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warn, DtmContainerResources.DTMContainerBase024);
            return true;
        }

        //IFdtTopology
        string IFdtTopology.CreateChild(string dtmId, string deviceIdentifierTagXml)
        {
            // Each IFdtTopology member logs its own message and then delegates to a private helper
            // shared with IFdtBtmTopology. Both interfaces therefore behave the same except for
            // the log text.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase027);
            return CreateChild(dtmId, deviceIdentifierTagXml);
        }

        bool IFdtTopology.DeleteChild(string dtmId, string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase028);
            return DeleteChild(dtmId, systemTag);
        }

        string IFdtTopology.GetChildNodes(string dtmId, string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase026);
            return GetChildNodes(dtmId, systemTag);
        }

        IDtm IFdtTopology.GetDtmForSystemTag(string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase029 + DtmContainerResources.BlankString + systemTag);
            // The lookup may return null when topology is missing or resolution fails. The second
            // log line records that null result before it reaches the caller.
            IDtm dtm = GetDtmForSystemTag(systemTag);
            if (dtm == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase029 + DtmContainerResources.BlankString + "return null");
            }
            return dtm;
        }

        string IFdtTopology.GetDtmInfoList()
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase030);

            if(_fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            // The DTM's supported FDT version is passed through so that the topology manager can
            // build the list in the matching format.
            MelmeNix.Runtime.FDTVersion fdtVersion = this.DtmData.DeviceTypeInfo.SupportedFDTVersion;
            try
            {
                return _fdtTopology.GetDtmInfoList(fdtVersion);
            }
            catch (Exception ex)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase039, ex);
                return string.Empty;
            }
        }

        string IFdtTopology.GetParentNodes(string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase025);
            return GetParentNodes(systemTag);
        }

        bool IFdtTopology.MoveChild(string parentSystemTag, string childSystemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase031);
            return MoveChild(parentSystemTag, childSystemTag);
        }

        bool IFdtTopology.ReleaseDtmForSystemTag(string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase032 + DtmContainerResources.BlankString + systemTag);
            // The error message passed in is used only when the topology manager is missing. The
            // result is logged after the call.
            bool result = ReleaseDtmForSystemTag(systemTag, DtmContainerResources.DTMContainerBase032);
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase032 + DtmContainerResources.BlankString + result.ToString());
            return result;
        }

        // IFdtBtmTopology
        bool IFdtBtmTopology.DeleteChild(string dtmId, string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase067);
            // BTM deletion uses the same helper as device deletion, including its reference
            // holding and its false-on-failure behaviour.
            return DeleteChild(dtmId, systemTag);
        }

        string IFdtBtmTopology.GetBtmInfoList()
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase069);

            if(_fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            try
            {
                // Failures are logged with the exception and turned into an empty list string, as
                // GetDtmInfoList does.
                return _fdtTopology.GetBtmInfoList();
            }
            catch (Exception ex)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase039, ex);
                return string.Empty;
            }
        }

        bool IFdtBtmTopology.MoveChild(string parentSystemTag, string childSystemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase070);
            return MoveChild(parentSystemTag, childSystemTag);
        }

        string IFdtBtmTopology.CreateChild(string dtmId, string deviceIdentifierTagXml)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase066);
            return CreateChild(dtmId, deviceIdentifierTagXml);
        }

        string IFdtBtmTopology.GetParentNodes(string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase064);
            return GetParentNodes(systemTag);
        }

        string IFdtBtmTopology.GetChildNodes(string dtmId, string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase065);
            return GetChildNodes(dtmId, systemTag);
        }

        IBtm IFdtBtmTopology.GetBtmForSystemTag(string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase068);
            // The helper returns an IDtm, and the cast passes null through unchanged. A non-null
            // object that does not implement IBtm makes the cast throw InvalidCastException to the
            // caller.
            return (IBtm)GetDtmForSystemTag(systemTag);
        }

        bool IFdtBtmTopology.ReleaseBtmForSystemTag(string systemTag)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase071);
            // The BTM-specific message is passed so that a missing topology manager is logged
            // under the BTM entry.
            return ReleaseDtmForSystemTag(systemTag, DtmContainerResources.DTMContainerBase071);
        }

        // IDtmRedundancyEvents
        public bool OnAddedRedundantChild(string redundantSystemTag, string masterDtmId)
        {
            // Forwards to the container events with this container's DtmId as the parent of the
            // redundant child. Any exception from a listener becomes false, and nothing is logged.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase073);

            try
            {
                _dtmContainerEvents.OnRedundantDtmAdded(this, redundantSystemTag, this.DtmId, masterDtmId);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public bool OnRemovedRedundantChild(string redundantSystemTag, string masterDtmId)
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase074);

            try
            {
                // Mirrors OnAddedRedundantChild: listener failures become false without logging.
                _dtmContainerEvents.OnRedundantDtmRemoved(this, redundantSystemTag, this.DtmId, masterDtmId);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public virtual void OnInstanceItemListChanged(string xmlData)  // IDtmSingleInstanceDataAccessEvents
        {
            // The single data access event handlers only log by default.
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase082);
        }

        public virtual void OnDeviceItemListChanged(string xmlData)  // IDtmSingleDeviceDataAccessEvents
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase083);
        }

        public virtual void OnItemListResponse(string dtmId, string xmlData)  // IDtmSingleDeviceDataAccessEvents
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase084);
        }

        public virtual void OnReadResponse(string dtmId, string xmlData)  // IDtmSingleDeviceDataAccessEvents
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase085);
        }

        public virtual void OnWriteResponse(string dtmId, string xmlData)  // IDtmSingleDeviceDataAccessEvents
        {
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase086);
        }

        /// <summary>
        /// Lazily fills the stored tag. When it is empty, the tag is extracted from the current
        /// parameter XML for the DTM's category. If extraction fails, the error is logged at
        /// Information level and the empty or null stored value is returned as it was.
        /// </summary>
        public string GetDtmTag()
        {
            if (string.IsNullOrEmpty(this.DtmData.XmlParameterTag))
            {
                try
                {
                    System.Xml.XmlNamespaceManager nsMgr;
                    string xmlDocument = this.GetDtmParametersXml(out nsMgr).OuterXml;
                    this.DtmData.XmlParameterTag = XmlFunctions.GetTagFromParameterXml(xmlDocument, this.DtmData.DtmCategory);
                }
                catch (Exception ex)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Information, ex.Message);
                }
            }

            return this.DtmData.XmlParameterTag;
        }

        public void SetDtmTag(string value, bool applyTagToXmlData)
        {
            // Computed before the new value is stored, by comparing it with the old tag using the
            // culture-sensitive invariant comparison. For example, changing "A" to "B" raises
            // DtmChanged in the finally block, while setting "A" again does not.
            bool callRaiseDtmDataChangedEvent = !value.Equals(DtmData.XmlParameterTag, System.StringComparison.InvariantCulture);

            this.DtmData.XmlParameterTag = value;
            try
            {
                // With applyTagToXmlData false, only the stored tag changes. With true, the tag is
                // written into the parameter XML, sent to the DTM and the GUI label is refreshed.
                if (applyTagToXmlData)
                {
                    XmlNamespaceManager nsMgr;
                    string xmlDocument = this.GetDtmParametersXml(out nsMgr).OuterXml;
                    xmlDocument = XmlFunctions.SetTagInParameterXml(xmlDocument, value, this.DtmData.DtmCategory);
                    // SetDtmParametersXml reloads the cache. With ProtectDtmTag on, that reload
                    // calls SetDtmTag(tagFromXml, false) again, which may replace XmlParameterTag
                    // with the value the DTM actually stored.
                    this.SetDtmParametersXml(xmlDocument);
                    this.SetSystemGuiLabel();

                    // Picks up a tag changed by that reload, so the data-changed notification
                    // carries the DTM's value rather than the requested one. For example, if "b"
                    // was requested and the DTM stored "B", the event reports "B".
                    string xmlParameterTag = this.DtmData.XmlParameterTag;
                    if (!xmlParameterTag.Equals(value))
                    {
                        value = xmlParameterTag;
                    }
                    this.DtmData.TriggerDataChangedEvent(LogData.ParameterTag, value);
                }
            }
            catch (Exception ex)
            {
                string message = DtmContainerResources.DTMContainerBase055 + DtmContainerResources.BlankString + ex.Message;
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Information, message);
            }
            finally
            {
                // Runs even when writing the XML failed, so a changed stored tag is always
                // announced. RaiseDtmDataChangedEvent suppresses the event during disposal.
                if (callRaiseDtmDataChangedEvent)
                {
                    this.RaiseDtmDataChangedEvent();
                }
            }
        }

        /// <summary>
        /// Returns the cached addresses only when forceUpdate is true, doNotRaiseDataChangedEvents
        /// is false and a cached value exists. In every other case the parameter XML is parsed
        /// again. With doNotRaiseDataChangedEvents true, the cache is also reloaded from the DTM
        /// first.
        /// </summary>
        public BusAddress[] GetBusAddress(bool forceUpdate, bool doNotRaiseDataChangedEvents)
        {
            if (doNotRaiseDataChangedEvents)
            {
                // UpdateCachedDtmParametersXml calls back here only as GetBusAddress(false,
                // false), which skips this branch, so the two methods cannot recurse into each
                // other.
                this.UpdateCachedDtmParametersXml();
            }

            if (this.DtmDataFdt1.BusAddressFdt1 == null || !forceUpdate || doNotRaiseDataChangedEvents)
            {
                System.Xml.XmlNamespaceManager nsMgr;
                XmlDocument doc = this.GetDtmParametersXml(out nsMgr);
                // A new namespace manager is built on the document's name table with pnlt and xsi
                // registered. The XPath below then resolves whichever manager GetDtmParametersXml
                // returned.
                nsMgr = new XmlNamespaceManager(doc.NameTable);
                nsMgr.AddNamespace("pnlt", FdtCategories.DtmParameterNamespace);
                nsMgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
                XmlNodeList node = doc.SelectNodes("/pnlt:DTMParameters/BusInformation", nsMgr);

                var listBusAddresses = XmlFunctions.GetBusAddressesFromBusInformationNode(node, nsMgr);

                BusAddress[] busAddresses = listBusAddresses.ToArray();
                // Zero addresses is not an error for master DTMs. They get one address with empty
                // XML and an empty string, which is returned without being stored in the cache.
                // Any other DTM type gets DTMFunctionNotSupportedException.
                if (busAddresses.Length == 0)
                {
                    if (this.IsMasterDtm())
                    {
                        return new[] { new BusAddress(string.Empty, string.Empty) };
                    }
                    else
                    {
                        string message = DtmContainerResources.DTMContainerBase057;
                        throw new DTMFunctionNotSupportedException(null, this.DtmId, message);
                    }
                }

                this.DtmDataFdt1.BusAddressFdt1 = busAddresses;

                // The outer XML of each BusInformation element is kept alongside the parsed
                // addresses, so the raw fragments stay available in the DTM data.
                if (node != null)
                {
                   var busInformationXmlNodes = new List<string>();
                   foreach(XmlElement element in node.Cast<XmlElement>())
                   {
                       busInformationXmlNodes.Add(element.OuterXml);
                   }

                   this.DtmData.Fdt1BusInformationXmlNodes = busInformationXmlNodes;
                }
            }

            return this.DtmDataFdt1.BusAddressFdt1;
        }

        /// <summary>
        /// The DTM must support the parameter interface for its kind (IBtmParameter for block DTMs,
        /// IDtmParameter otherwise). Otherwise DTMFunctionNotSupportedException is thrown before
        /// the XML is touched. The new address is written into the parameter XML, which is then
        /// sent back through SetDtmParametersXml.
        /// </summary>
        public void SetBusAddress(BusAddress busAddress)
        {
            if (this.IsBlockDevice)
            {
                if (!(this.Fdt12XDtmObject is IBtmParameter))
                {
                    String message = DtmContainerResources.DTMContainerBase060;
                    throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
                }
            }
            else
            {
                if (!(this.Fdt12XDtmObject is IDtmParameter))
                {
                    String message = DtmContainerResources.DTMContainerBase033;
                    throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
                }
            }

            XmlNamespaceManager nsMgr;
            XmlDocument doc = this.GetDtmParametersXml(out nsMgr);
            // Prefixes are added to the manager returned with the document, because the XPath
            // queries below use pnlt.
            nsMgr.AddNamespace("pnlt", FdtCategories.DtmParameterNamespace);
            nsMgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");

            bool busInformationSet = false;

            ////set bus address in fixed hardware elements
            string searchString = "/pnlt:CommunicationModuleDTMParameter/BaseDTMParameter/HardwareDescription/BusInformation";
            // Fixed hardware BusInformation elements are tried first under two roots. If both
            // exist, both receive the address and the second sets the cached address last.
            XmlElement busInformationNode = (XmlElement)doc.SelectSingleNode(searchString, nsMgr);

            if (busInformationNode != null)
            {
                string s = busAddress.BusAddressString;
                busInformationNode.SetAttribute("BusAddress", s);
                this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(string.Empty, s) };
                busInformationSet = true;
            }

            searchString = "/pnlt:BaseDTMParameter/HardwareDescription/BusInformation";
            busInformationNode = (XmlElement)doc.SelectSingleNode(searchString, nsMgr);

            if (busInformationNode != null)
            {
                string address = busAddress.BusAddressString;
                busInformationNode.SetAttribute("BusAddress", address);
                this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(string.Empty, address) };
                busInformationSet = true;
            }

            //search for busprotocol
            if (!busInformationSet)
            {
                // Creates DtmInformation when it is missing, so the document can gain that element
                // even if no protocol handler applies later.
                XmlElement dtmInformation = XmlGetDtmInformationElement(doc.SelectSingleNode("/pnlt:DTMParameters/DeviceData", nsMgr), nsMgr);

                // Bus protocols are read from the document in order, and the first protocol that
                // sets the address stops the loop through the break below. The Asi case can report
                // false, and then the next protocol is tried.
                foreach (var busProtocol in XmlFunctions.GetBusProtocolsAs(doc.OuterXml))
                {
                    Guid bpId = busProtocol.ProtocolId;

                    // For the Profibus DP variants, a new BusInformation element carrying the
                    // address is appended under DtmInformation.
                    if (FdtCategories.IsProfibusDpvx(bpId))
                    {
                        string s = busAddress.BusAddressString;
                        busInformationNode = doc.CreateElement("BusInformation", FdtCategories.DtmParameterNamespace);
                        busInformationNode.SetAttribute("BusAddress", s);
                        this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(string.Empty, s) };
                        dtmInformation.AppendChild(busInformationNode);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.CipControlNet || bpId == FdtCategories.CipDeviceNet)
                    {
                        // ControlNet and DeviceNet share one handler. The last argument selects
                        // the non-EtherNet/IP node and attribute names.
                        this.SetCipNodeNumber(busAddress, dtmInformation, nsMgr, false);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.CipEthernetIp)
                    {
                        this.SetCipNodeNumber(busAddress, dtmInformation, nsMgr, true);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.FfH1)
                    {
                        this.SetFfNodeNumber(busAddress, dtmInformation, nsMgr);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.FfHse || bpId == FdtCategories.FfStandardBlockProtocol)
                    {
                        busInformationSet = true; // only GatewayId and LinkManagerId exist - no further information can be set by address
                    }
                    else if (bpId == FdtCategories.ProfiNetIo)
                    {
                        this.SetProfiNetNodeNumber(busAddress, dtmInformation, nsMgr);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.ModbusTcp)
                    {
                        // Modbus TCP needs the three separate parts of a ModbusTcpBusAddress. A
                        // plain BusAddress is rejected with ArgumentException, and the XML is left
                        // unwritten.
                        ModbusTcpBusAddress addr = busAddress as ModbusTcpBusAddress;
                        if (addr == null)
                        {
                            throw new ArgumentException("Wrong type of BusAddress parameter", "busAddress");
                        }

                        this.SetModbusTcpAddress(addr, dtmInformation, nsMgr);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.SercosIii)
                    {
                        this.SetSercosNodeNumber(busAddress, doc, nsMgr);
                        busInformationSet = true;
                    }
                    else if (bpId == FdtCategories.Asi)
                    {
                        busInformationSet = SetAsNodeNumber(busAddress, doc, nsMgr);
                    }
                    else if (bpId == FdtCategories.Interbus)
                    {
                        this.SetIbsNodeNumber(busAddress, doc, nsMgr);
                        busInformationSet = true;
                    }

                    if (busInformationSet)
                    {
                        break;
                    }
                }

                // Fallback when no protocol handled the address. A BusInformation element is
                // appended only when DtmInformation has none yet and the address parses as an
                // Int32. For example, "12" adds BusAddress="12", while "a;b" adds nothing.
                if (!busInformationSet)
                {
                    if (dtmInformation.SelectSingleNode("pnlt:BusInformation", nsMgr) == null) //do not create a second bus information
                    {
                        int dummyInt;
                        if (Int32.TryParse(busAddress.BusAddressString, out dummyInt))
                        {
                            string address = busAddress.BusAddressString;
                            busInformationNode = doc.CreateElement("BusInformation", FdtCategories.DtmParameterNamespace);
                            busInformationNode.SetAttribute("BusAddress", address);
                            this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(string.Empty, address) };
                            dtmInformation.AppendChild(busInformationNode);
                        }
                    }
                }
            }

            // The document is always written back, even when no branch changed it. The write
            // validates the XML, sends it to the DTM and reloads the cache.
            this.SetDtmParametersXml(doc.OuterXml);
        }

        /// <summary>
        /// Sends the environment's window caption for this DTM to the DTM as its system GUI label.
        /// It silently does nothing when the DTM lacks IDtm2, when there is no environment or
        /// environment GUI, or when the caption is empty or unavailable. Other failures are logged
        /// at Information level and not thrown.
        /// </summary>
        public void SetSystemGuiLabel()
        {
            try
            {
                IDtm2 dtm2 = this.Fdt12XDtmObject as IDtm2;
                if (dtm2 == null)
                {
                    return;
                }

                if(this.Environment == null)
                {
                    return;
                }

                IEnvironmentGui environmentGui = this.Environment.EnvironmentGui;
                if(environmentGui == null)
                {
                    return;
                }

                string windowCaption = null;
                try
                {
                    // A failure to get the caption is treated like an empty caption, which ends
                    // the method at the check below.
                    windowCaption = environmentGui.GetWindowCaption(this.DtmId, string.Empty, false);
                }
                catch
                {
                    //OK, use fallback if no window caption is available
                }

                if(string.IsNullOrEmpty(windowCaption))
                {
                    return;
                }

                // Builds an empty SystemGuiLabel element in the label namespace from a fixed
                // template. The label text is set afterwards through the DOM instead of being
                // formatted into the string.
                string systemGuiLabel = string.Format(System.Globalization.CultureInfo.InvariantCulture, "<pnlt:SystemGuiLabel xmlns:pnlt=\"{0}\" xsi:schemaLocation=\"{0} {1}/Fdt1_DTMSystemGuiLabel_v1.1.0.xsd\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"></pnlt:SystemGuiLabel>", FdtCategories.DtmSystemGuiLabelNamespace, "http://www.w3.org/2001/XMLSchema-instance");

                System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();

                System.Xml.XmlNamespaceManager nsMgr = new System.Xml.XmlNamespaceManager(xmlDoc.NameTable);
                nsMgr.AddNamespace("pnlt", FdtCategories.DtmSystemGuiLabelNamespace);
                nsMgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");

                xmlDoc.LoadXml(systemGuiLabel);
                XmlNode systemGuiNode = xmlDoc.SelectSingleNode("/pnlt:SystemGuiLabel", nsMgr);
                // The window caption becomes the label's Label attribute before the XML is passed
                // to the DTM.
                systemGuiNode.Attributes["Label"].Value = windowCaption;

                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase080);

                dtm2.SetSystemGuiLabel(xmlDoc.OuterXml);
            }
            catch (Exception ex)
            {
                string message = DtmContainerResources.DTMContainerBase080 + DtmContainerResources.BlankString + ex.Message;
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Information, message);
            }
        }

        /// <summary>
        /// Method to access the current DTM Information for the current DTM instance.
        /// </summary>
        /// <param name="xmlNsMgr">The validated parameters' data from the DTM instance's DtmInformation attribute.</param>
        /// <returns>The DTM Information of the current DTM</returns>
        internal string GetDtmInformation(out System.Xml.XmlNamespaceManager xmlNsMgr)
        {
            // Chooses IBtmInformation for block DTMs and IDtmInformation otherwise. A missing
            // interface throws RuntimeFrameException. Failures of the call or of validation are
            // wrapped by GetCausalException. The raw string is returned after validation, and the
            // namespace manager comes from ValidateXmlData.
            string dtmInformation;
            if (this.IsBlockDevice)
            {
                // Bloc device
                IBtmInformation btmInfo = this.Fdt12XDtmObject as IBtmInformation;
                if (btmInfo == null)
                {
                    String message = DtmContainerResources.DTMContainerBase059;
                    throw new RuntimeFrameException(this, message);
                }
                try
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase072);
                    dtmInformation = btmInfo.GetInformation();
                    this.ValidateXmlData(dtmInformation, out xmlNsMgr);
                    return dtmInformation;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMContainerBase052, ex);
                }
            }
            else
            {
                // Device DTM
                IDtmInformation di = this.Fdt12XDtmObject as IDtmInformation;
                if (di == null)
                {
                    String message = DtmContainerResources.DTMContainerBase051;
                    throw new RuntimeFrameException(this, message);
                }
                try
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase044);
                    dtmInformation = di.GetInformation();
                    this.ValidateXmlData(dtmInformation, out xmlNsMgr);
                    return dtmInformation;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMContainerBase052, ex);
                }
            }
        }

        internal ICustomBusAddress GetCustomBusAddress(Guid busProtocolIdentification, bool doNotRaiseDataChangedEvents)
        {
            // With doNotRaiseDataChangedEvents false, the cache is reloaded and the addresses
            // reparsed first through GetBusAddress(false, true), so the factory sees current DTM
            // data.
            if (!doNotRaiseDataChangedEvents)
            {
                this.GetBusAddress(false, true);
            }

            return Fdt1CustomBusAddressFactory.GetCustomBusAddress(busProtocolIdentification, this.DtmData, this.IocContainer);
        }

        /// <summary>
        /// Does nothing when no event logging aspect is attached. DtmData may still be null, so the
        /// tag is read with a null-conditional and logged as null in that case.
        /// </summary>
        protected void LogEvent(LogEventTypeEnum eventType, string message, params Object[] data)
        {
            if (this.EventLoggingAspect == null)
            {
                return;
            }

            LogEvent logEvent = new LogEvent()
            {
                Type = eventType,
                Source = Fdt1.InternalModuleInfo.ModuleName,
                DtmSystemGuiLabel = this.DtmData?.XmlParameterTag,
                DtmId = this.DtmId,
                Message = message,
                Data = data
            };
            this.EventLoggingAspect.LogEvent(logEvent);
        }

        protected XmlDocument GetDtmParametersXml(out XmlNamespaceManager xmlNsMgr)
        {
            // With an empty cache, the parameters are loaded from the DTM and the result goes
            // through ValidateXmlData, which also provides a populated namespace manager. If
            // loading yields nothing, the cache stays empty and ValidateXmlData receives an empty
            // string.
            if (string.IsNullOrEmpty(this._cachedDtmParametersXml.Value))
            {
                this.UpdateCachedDtmParametersXml();
                return this.ValidateXmlData(this._cachedDtmParametersXml.Value, out xmlNsMgr);
            }

            // A cached value is parsed into a fresh document on each call, so callers can edit it
            // without touching the cache until they pass it to SetDtmParametersXml. The namespace
            // manager returned here has no prefixes added, and callers register their own.
            System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
            xmlNsMgr = new System.Xml.XmlNamespaceManager(xmlDocument.NameTable);
            xmlDocument.LoadXml(this._cachedDtmParametersXml.Value);

            return xmlDocument;
        }

        /// <summary>
        /// Validation runs first, so invalid XML throws before anything is stored or sent. If the
        /// DTM lacks the parameter interface, the XML is kept only in the cache with a warning. Any
        /// failure of the write or the reload is wrapped in DTMException.
        /// </summary>
        protected void SetDtmParametersXml(string xmlData)
        {
            System.Xml.XmlNamespaceManager xmlNsMgr;
            this.ValidateXmlData(xmlData, out xmlNsMgr);
            if (this.IsBlockDevice)
            {
                IBtmParameter parameter = this.Fdt12XDtmObject as IBtmParameter;
                if (parameter == null)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warn, DtmContainerResources.DTMContainerBase060);
                    // Without IBtmParameter, the given XML becomes the cache directly, so later
                    // reads return what was set even though the DTM never received it.
                    this._cachedDtmParametersXml.Value = xmlData;
                    return;
                }
                try
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase061);
                    if (!parameter.SetParameters(IndividualDtmParameterAccess.DtmParameterXmlSchemaPath, xmlData))
                    {
                        throw new RuntimeFrameException(this, DtmContainerResources.DTMContainerBase062);
                    }

                    // Update local data
                    this.UpdateCachedDtmParametersXml();
                }
                catch (Exception ex)
                {
                    throw new DTMException(this, this.DtmId, DtmContainerResources.DTMContainerBase056, ex);
                }

                return;
            }

            IDtmParameter dtmParameter = this.Fdt12XDtmObject as IDtmParameter;
            if (dtmParameter == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warn, DtmContainerResources.DTMContainerBase033);
                this._cachedDtmParametersXml.Value = xmlData;
                return;
            }
            try
            {
                // Device DTMs receive the XML only after a successful parameter read has set this
                // flag. Otherwise only the reload below runs.
                if (this._dtmSupportsParameterization)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase054);
                    if (!dtmParameter.SetParameters(IndividualDtmParameterAccess.DtmParameterXmlSchemaPath, xmlData))
                    {
                        throw new RuntimeFrameException(this, DtmContainerResources.DTMContainerBase048);
                    }
                }
                // Update local data
                this.UpdateCachedDtmParametersXml();
            }
            catch (Exception ex)
            {
                throw new DTMException(this, this.DtmId, DtmContainerResources.DTMContainerBase056, ex);
            }

        }

        /// <summary>
        /// Pipeline: read parameters from the DTM and validate them, then update or synthesize the
        /// cache. Next, compare the DeviceData section with the active device type info and update
        /// it when it differs. Finally refresh the cached bus addresses and, if protected, the tag.
        /// Read failures are logged, and the steps continue with whatever the cache holds.
        /// </summary>
        protected void UpdateCachedDtmParametersXml()
        {
            string xmlData = string.Empty;
            ITypeInfoProviderFdt1 typeInfoProvider;
            if (this.IsBlockDevice)
            {
                // Block DTM
                IBtmParameter parameter = this.Fdt12XDtmObject as IBtmParameter;
                if (parameter == null)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warn, DtmContainerResources.DTMContainerBase060);
                }
                else
                {
                    try
                    {
                        LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase063);
                        xmlData = parameter.GetParameters(IndividualDtmParameterAccess.DtmParameterXmlSchemaPath);
                        // Validation is skipped for an empty result. A validation exception is
                        // caught below, and the read XML is still kept in xmlData and cached.
                        if (!string.IsNullOrEmpty(xmlData))
                        {
                            XmlNamespaceManager nsMgr;
                            Fdt1Validator.ValidateXmlDataDocument(xmlData, out nsMgr);
                        }
                    }
                    catch (Exception ex)
                    {
                        string message = DtmContainerResources.DTMContainerBase034 + DtmContainerResources.BlankString + ex.Message;
                        LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, message, ex);
                    }
                }
            }
            else
            {
                // Device DTM
                IDtmParameter dtmParameter = this.Fdt12XDtmObject as IDtmParameter;
                if (dtmParameter == null)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warn, DtmContainerResources.DTMContainerBase033);
                }
                else
                {
                    try
                    {
                        LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, DtmContainerResources.DTMContainerBase053);
                        xmlData = dtmParameter.GetParameters(IndividualDtmParameterAccess.DtmParameterXmlSchemaPath);
                        if (!string.IsNullOrEmpty(xmlData))
                        {
                            XmlNamespaceManager nsMgr;
                            Fdt1Validator.ValidateXmlDataDocument(xmlData, out nsMgr);
                        }
                    }
                    catch (Exception ex)
                    {
                        string message = DtmContainerResources.DTMContainerBase034 + DtmContainerResources.BlankString + ex.Message;
                        LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, message, ex);
                    }
                }
            }

            // A non-empty read means the DTM supports parameter access. SetDtmParametersXml relies
            // on this flag to decide whether device DTMs receive SetParameters.
            this._dtmSupportsParameterization = !string.IsNullOrEmpty(xmlData);

            // Update device type information
            typeInfoProvider = this.DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;

            // A successful read replaces the cache. A failed read keeps the previous cache, and
            // only an empty cache is filled with default parameter XML generated from the device
            // type XML. Without a type info provider, the cache stays empty.
            if (this._dtmSupportsParameterization)
            {
                this._cachedDtmParametersXml.Value = xmlData;
            }
            else if (string.IsNullOrEmpty(this._cachedDtmParametersXml.Value))
            {
                // Failed to obtain DTMParameters and no value assigned yet: Set an empty xml as value
                if (typeInfoProvider != null)
                {
                    if (this.IsBlockDevice)
                    {
                        string xmlDataInformation = typeInfoProvider.XmlDeviceTypeInfo;
                        this._cachedDtmParametersXml.Value = XmlFunctions.CreateBtmParametersXml(xmlDataInformation, FdtCategories.DtmParameterSchemaFile, FdtCategories.DtmParameterNamespace);
                    } 
                    else
                    {
                        string xmlDataInformation = typeInfoProvider.XmlDeviceTypeInfo;
                        this._cachedDtmParametersXml.Value = XmlFunctions.CreateDtmParametersXml(xmlDataInformation, FdtCategories.DtmParameterSchemaFile, FdtCategories.DtmParameterNamespace);
                    }
                    
                }
            }

            // check if new device type data are available
            string deviceTypeData = string.Empty;

            // transfer hardware settings
            try
            {
                XmlDocument xmlDocument = new XmlDocument();
                // An empty cache makes LoadXml throw. The catch then logs DTMContainerBase087 at
                // Error level and deviceTypeData stays empty, so the device type comparison below
                // is skipped.
                if (this._cachedDtmParametersXml.Value != null)
                {
                    xmlDocument.LoadXml(this._cachedDtmParametersXml.Value);
                }

                XmlNamespaceManager nsMgr = new XmlNamespaceManager(xmlDocument.NameTable);
                nsMgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
                string nodeName;
                // Block DTMs use the block parameter namespace and the BlockDTMParameters root.
                // Device DTMs use the DTM parameter namespace and the DTMParameters root.
                if (this.IsBlockDevice)
                {
                    nsMgr.AddNamespace("pnlt", FdtCategories.BdtmParameterNamespace);
                    nodeName = "/pnlt:BlockDTMParameters/DeviceData";
                }
                else
                {
                    nsMgr.AddNamespace("pnlt", FdtCategories.DtmParameterNamespace);
                    nodeName = "/pnlt:DTMParameters/DeviceData";
                }

                XmlNode deviceDataNode = xmlDocument.SelectSingleNode(nodeName, nsMgr);
                if (deviceDataNode == null)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Warning, DtmContainerResources.DTMContainerBase087);
                }
                else
                {
                    deviceTypeData = deviceDataNode.OuterXml;
                }
            }
            catch
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase087);
            }

            // Both the extracted DeviceData fragment and a current provider are required.
            // Otherwise device type info is left unchanged.
            if (!string.IsNullOrEmpty(deviceTypeData) && (null != typeInfoProvider))
            {
                bool deviceTypeDataChanged = false;
                IDtmRuntimeFactoryFdt1 dtmRuntimeFactory = this.IocContainer.Resolve<IDtmRuntimeFactoryFdt1>(true);
                // A comparison provider is built from the cached DeviceData with the current
                // DTMType, ProgId and FDT version, so differences can come only from the XML
                // content.
                ITypeInfoProviderFdt1 compareDeviceTypeInfo = dtmRuntimeFactory.CreateTypeInfoProvider(typeInfoProvider.DTMType, typeInfoProvider.DtmProgId, deviceTypeData, typeInfoProvider.SupportedFDTVersion);

                // A CompareTo result other than 0 means the DTM now reports different device type
                // data. The active info is replaced and listeners are notified once.
                if (compareDeviceTypeInfo.CompareTo(typeInfoProvider) != 0)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Debug, "FDT device type data changed during DTM runtime");

                    // This optional check only logs when the new data are not among those the DTM
                    // lists in its information. The update below happens either way.
                    if (this.Settings.GetValidateDeviceTypeChanges(false))
                    {
                        if (!this.AreDeviceTypeInfoInstalled(typeInfoProvider.DtmProgId, compareDeviceTypeInfo))
                        {
                            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Information, DtmContainerResources.DTMContainerBase090);
                        }
                    }

                    // update device type data
                    this.DtmData.UpdateActiveDeviceTypeInfo(compareDeviceTypeInfo);

                    // update references
                    typeInfoProvider = this.DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
                    deviceTypeDataChanged = true;

                    // raise event that deviceTypeInfo has been changed
                    this.RaiseDtmDeviceTypeInfoChangedEvent();
                }

                // An icon difference alone also replaces the device type info. The
                // deviceTypeDataChanged guard keeps the event from being raised twice when the
                // branch above already ran.
                if (compareDeviceTypeInfo.Icon != typeInfoProvider.Icon && !deviceTypeDataChanged)
                {
                    this.DtmData.UpdateActiveDeviceTypeInfo(compareDeviceTypeInfo);
                    typeInfoProvider = this.DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
                    deviceTypeDataChanged = true;

                    // raise event that deviceTypeInfo has been changed
                    this.RaiseDtmDeviceTypeInfoChangedEvent();
                }
            }

            // forceUpdate false becomes GetBusAddress(false, false), which reparses the new cache
            // without reloading it, so this call does not recurse into this method.
            this.UpdateCachedBusAddress(false);

            // SetDtmTag
            if (!this._protectDtmTag)
            {
                return;
            }

            // The tag is re-derived from the refreshed cache and applied with applyTagToXmlData
            // false. Nothing is written back to the DTM, but a changed tag still raises
            // DtmChanged.
            string newXmlParameterTag = XmlFunctions.GetTagFromParameterXml(this._cachedDtmParametersXml.Value, this.DtmData.DtmCategory);
            this.SetDtmTag(newXmlParameterTag, false);
        }

        /// <summary>
        /// Reparses the bus addresses and raises DtmChanged when they differ from the previous
        /// ones. forceUpdate is passed as GetBusAddress's doNotRaiseDataChangedEvents argument, so
        /// true also reloads the parameters from the DTM first. All exceptions are swallowed and
        /// end the method without an event.
        /// </summary>
        protected void UpdateCachedBusAddress(bool forceUpdate)
        {
            try
            {
                BusAddress[] oldAddress = this.DtmDataFdt1.BusAddressFdt1;

                this.GetBusAddress(false, forceUpdate);

                BusAddress[] newAddress = this.DtmDataFdt1.BusAddressFdt1;

                // No comparison is possible when either side is null, for example on the first
                // parse when nothing was cached yet, so no event is raised.
                if(oldAddress == null || newAddress == null)
                {
                    return;
                }

                // Different lengths mean a change. With equal lengths, each old address is keyed
                // by the neutral form of its bus information XML, and the first new address
                // missing from that map marks a change. For example, old [A] and new [B] is a
                // change, and B's address string becomes CurrentBusAddressString.
                bool addressChanged = !(oldAddress.Length == newAddress.Length);

                if (!addressChanged)
                {
                    var addressMap = new Hashtable();
                    foreach (var oldBusAddress in oldAddress)
                    {
                        // Hashtable.Add throws on a duplicate key, so two old addresses with the
                        // same neutral XML end the method through the outer catch, with no event.
                        addressMap.Add(XmlFunctions.GetNeutralFormOf(oldBusAddress.BusInformationXml), oldBusAddress);
                    }

                    foreach (var newBusAddress in newAddress)
                    {
                        if (!addressMap.Contains(XmlFunctions.GetNeutralFormOf(newBusAddress.BusInformationXml)))
                        {
                            addressChanged = true;
                            if (this.DtmData == null)
                            {
                                break;
                            }

                            this.DtmData.CurrentBusAddressString = newBusAddress.BusAddressString;
                            break;
                        }
                    }
                }

                // Raise event to notify that DTM has changed
                if (addressChanged)
                {
                    // Raised directly on the container events, without the DisposeCurrentlyActive
                    // check that RaiseDtmDataChangedEvent applies.
                    this._dtmContainerEvents.OnDtmChanged(this, this.DtmId);
                }
            }
            catch
            {
                // OK - Ignore update problems
            }
        }

        /// <summary>
        /// The change notification is suppressed while the container is being disposed. At any
        /// other time it is always raised.
        /// </summary>
        protected void RaiseDtmDataChangedEvent()
        {
            if (this.DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
            {
                this._dtmContainerEvents.OnDtmChanged(this, this.DtmId);
            }
        }

        /// <summary>
        /// Raised without a state check whenever UpdateCachedDtmParametersXml replaces the active
        /// device type info.
        /// </summary>
        protected void RaiseDtmDeviceTypeInfoChangedEvent()
        {
            this._dtmContainerEvents.OnDtmDeviceTypeInfoChanged(this, this.DtmId);
        }

        /// <summary>
        /// Returns the existing DtmInformation child of the given node, or creates one and places
        /// it to keep sibling order. The new element goes after DescriptiveLabel if present, else
        /// before HardwareDescription, else before CapabilityDescription, else at the end.
        /// </summary>
        private static XmlElement XmlGetDtmInformationElement(XmlNode xmlParent, XmlNamespaceManager nsmgr)
        {
            XmlElement dtmInformation = (XmlElement)xmlParent.SelectSingleNode("pnlt:DtmInformation", nsmgr);
            if (dtmInformation != null)
            {
                return dtmInformation;
            }

            dtmInformation = xmlParent.OwnerDocument.CreateElement("DtmInformation", FdtCategories.DtmParameterNamespace);
            XmlNode replaceNode = xmlParent.SelectSingleNode("pnlt:DescriptiveLabel", nsmgr);
            if (replaceNode != null)
            {
                xmlParent.InsertAfter(dtmInformation, replaceNode);
                return dtmInformation;
            }

            replaceNode = xmlParent.SelectSingleNode("pnlt:HardwareDescription", nsmgr);
            if (replaceNode != null)
            {
                xmlParent.InsertBefore(dtmInformation, replaceNode);
                return dtmInformation;
            }

            replaceNode = xmlParent.SelectSingleNode("pnlt:CapabilityDescription", nsmgr);
            if (replaceNode != null)
            {
                xmlParent.InsertBefore(dtmInformation, replaceNode);
                return dtmInformation;
            }

            xmlParent.AppendChild(dtmInformation);
            return dtmInformation;
        }

        /// <summary>
        /// Fetches the DTM's information XML, builds a type info provider from each DeviceData
        /// element in it, and returns true when any of them compares equal to the given device type
        /// info. Any exception is logged and gives false.
        /// </summary>
        private bool AreDeviceTypeInfoInstalled(string dtmProgId, ITypeInfoProvider currentDeviceTypeInfo)
        {
            try
            {
                XmlNamespaceManager nsMgr;
                string xmlDtmInformation = this.GetDtmInformation(out nsMgr);
                XmlDocument doc = new System.Xml.XmlDocument();
                if (xmlDtmInformation != null)
                {
                    doc.LoadXml(xmlDtmInformation);
                }
                nsMgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
                string searchString;
                // Only the block branch registers pnlt here. The device branch relies on the
                // prefixes already present in the manager returned by GetDtmInformation.
                if (this.IsBlockDevice)
                {
                    nsMgr.AddNamespace("pnlt", FdtCategories.BdtmParameterNamespace);
                    searchString = "/pnlt:BlockDTMParameters/DeviceData";
                }
                else
                {
                    searchString = "/pnlt:DTMParameters/DeviceData";
                }
                XmlNodeList deviceTypeDataNodeList = doc.SelectNodes(searchString, nsMgr);
                IDtmRuntimeFactoryFdt1 dtmRuntimeFactory = this.IocContainer.Resolve<IDtmRuntimeFactoryFdt1>(true);
                foreach (XmlNode deviceTypeDataNode in deviceTypeDataNodeList)
                {
                    ITypeInfoProviderFdt1 compareDeviceTypeInfo = dtmRuntimeFactory.CreateTypeInfoProvider(this.DtmData.DeviceTypeInfo.DTMType, dtmProgId, deviceTypeDataNode.OuterXml, this.DtmData.DeviceTypeInfo.SupportedFDTVersion);

                    if (compareDeviceTypeInfo.CompareTo(currentDeviceTypeInfo) == 0)
                    {
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase089, ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// EtherNet/IP sets the IpAddress attribute of the EtherNet/IP hardware settings. The other
        /// CIP protocols set NodeNumber of the ControlNet settings. The XPath starts with //, so it
        /// searches the whole document, not only below dtmInformation. The element and attribute
        /// must exist. The cached address records DtmInformation's inner XML.
        /// </summary>
        private void SetCipNodeNumber(MelmeNix.Runtime.BusAddress busAddress, XmlNode dtmInformation, XmlNamespaceManager nsMgr, bool isEthernetIp)
        {
            string id = busAddress.BusAddressString;
            string nodeName = isEthernetIp ? "CIP_EthernetIP_HardwareSettings" : "CIP_Controlnet_HardwareSettings";
            string busAddressAttributeName = isEthernetIp ? "IpAddress" : "NodeNumber";

            nsMgr.AddNamespace("attr", FdtCategories.BPCipEthernetIpNamespace);
            nsMgr.AddNamespace("p2", FdtCategories.BPCipNamespace);

            string searchString = string.Format(System.Globalization.CultureInfo.InvariantCulture, "//pnlt:BusInformation/pnlt:HardwareSettings/p2:{0}", nodeName);
            XmlNode cipHws = dtmInformation.SelectSingleNode(searchString, nsMgr);
            cipHws.Attributes[busAddressAttributeName].Value = id;
            this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(dtmInformation.InnerXml, id) };
        }

        /// <summary>
        /// Writes the address string into TAddress of the FF H1 hardware settings, found anywhere
        /// in the document. The element and attribute must exist.
        /// </summary>
        private void SetFfNodeNumber(MelmeNix.Runtime.BusAddress busAddress, XmlNode dtmInformation, XmlNamespaceManager nsMgr)
        {
            string id = busAddress.BusAddressString;

            nsMgr.AddNamespace("p2", FdtCategories.BPFfH1Namespace);
            XmlNode ffHs = dtmInformation.SelectSingleNode("//pnlt:BusInformation/pnlt:HardwareSettings/p2:FF_H1_HardwareSettings", nsMgr);
            ffHs.Attributes["TAddress"].Value = id;
            this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(dtmInformation.InnerXml, id) };
        }

        /// <summary>
        /// The address is split on ';'. The first part always becomes DeviceName. The other
        /// attributes are set only when there are exactly five parts. For example, "dev;t;i;if;"
        /// sets DeviceType t, DeviceIdentification i and InterfaceName if, and keeps IpParameterSet
        /// because the fifth part is empty. "dev;t" sets only DeviceName.
        /// </summary>
        private void SetProfiNetNodeNumber(MelmeNix.Runtime.BusAddress busAddress, XmlNode dtmInformation, XmlNamespaceManager nsMgr)
        {
            string id = busAddress.BusAddressString;
            string[] ids = id.Split(';');

            nsMgr.AddNamespace("p2", FdtCategories.BPProfiNetIoNamespace);
            XmlNode identificationData = dtmInformation.SelectSingleNode("//pnlt:BusInformation/pnlt:ProtocolSpecific/p2:ProfiNetIdentification", nsMgr);
            identificationData.Attributes["DeviceName"].Value = ids[0];

            if (ids.Length == 5)
            {
                identificationData.Attributes["DeviceType"].Value = ids[1];
                identificationData.Attributes["DeviceIdentification"].Value = ids[2];
                identificationData.Attributes["InterfaceName"].Value = ids[3];
                if (!string.IsNullOrEmpty(ids[4]))
                {
                    identificationData.Attributes["IpParameterSet"].Value = ids[4];
                }
            }

            this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(dtmInformation.InnerXml, id) };
        }

        /// <summary>
        /// The ';'-separated address needs at least three parts, because indexes 0 to 2 are read.
        /// Fewer parts throw IndexOutOfRangeException to SetBusAddress's caller. The cached address
        /// records the whole document's inner XML together with the unsplit string.
        /// </summary>
        private void SetIbsNodeNumber(MelmeNix.Runtime.BusAddress busAddress, XmlDocument doc, XmlNamespaceManager nsMgr)
        {
            string id = busAddress.BusAddressString;
            string[] ids = id.Split(';');

            nsMgr.AddNamespace("p2", FdtCategories.BPInterbusNamespace);
            XmlNode idString = doc.SelectSingleNode("/pnlt:DTMParameters/p2:Ibs_Continuing_Bus_DTMParameter/p2:Ibs_Device_Information/p2:Ibs_Device_IdString", nsMgr);
            idString.Attributes["Device_Id_String"].Value = ids[0];
            idString.Attributes["Device_Id_String"].Value = ids[1];
            idString.Attributes["DeviceIdentification"].Value = ids[2];
            this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(doc.InnerXml, id) };
        }

        /// <summary>
        /// IP_Address must already exist and is always overwritten. IP_Port and SlaveAddress are
        /// created only when missing and their value is non-empty, but existing ones are
        /// overwritten even with an empty value. For example, a missing IP_Port with port "" stays
        /// absent. The cached address keeps DtmInformation's outer XML and all three parts.
        /// </summary>
        private void SetModbusTcpAddress(ModbusTcpBusAddress busAddress, XmlNode dtmInformation, XmlNamespaceManager nsMgr)
        {
            string ip = busAddress.TcpAddress;
            string port = busAddress.TcpPort;
            string address = busAddress.SlaveAddress;

            nsMgr.AddNamespace("p1", FdtCategories.BPModbusTcpNamespace);
            nsMgr.AddNamespace("p2", FdtCategories.BPGeneralNamespace);
            XmlNode modbusTCP = dtmInformation.SelectSingleNode("//pnlt:BusInformation/pnlt:ProtocolSpecific/p1:Modbus_TCP_Data", nsMgr);
            modbusTCP.Attributes["IP_Address"].Value = ip;

            XmlAttribute portNode = modbusTCP.Attributes["IP_Port"];
            if (portNode == null && !string.IsNullOrEmpty(port))
            {
                portNode = modbusTCP.OwnerDocument.CreateAttribute("IP_Port");
                modbusTCP.Attributes.Append(portNode);
            }
            if (portNode != null)
            {
                portNode.Value = port;
            }

            XmlAttribute slaveAddrNode = modbusTCP.Attributes["SlaveAddress"];
            if (slaveAddrNode == null && !string.IsNullOrEmpty(address))
            {
                slaveAddrNode = modbusTCP.OwnerDocument.CreateAttribute("SlaveAddress");
                modbusTCP.Attributes.Append(slaveAddrNode);
            }
            if (slaveAddrNode != null)
            {
                slaveAddrNode.Value = address;
            }

            this.DtmDataFdt1.BusAddressFdt1 = new BusAddress[] { new ModbusTcpBusAddress(dtmInformation.OuterXml, ip, port, address) };
        }

        /// <summary>
        /// Writes the address string into MAC_Address of the slave's network identification, which
        /// must exist. The cached address keeps the bus information XML passed in by the caller.
        /// </summary>
        private void SetSercosNodeNumber(MelmeNix.Runtime.BusAddress busAddress, XmlDocument doc, XmlNamespaceManager nsMgr)
        {
            nsMgr.AddNamespace("pss2", FdtCategories.BPSercosIiiNamespace);
            XmlNode networkIdentification = doc.SelectSingleNode("/pnlt:DTMParameters/pss2:SERCOS_III_SlaveDTMParameter/pss2:SERCOS_III_NetworkIdentification", nsMgr);
            networkIdentification.Attributes["MAC_Address"].Value = busAddress.BusAddressString;
            this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(busAddress.BusInformationXml, busAddress.BusAddressString) };
        }

        /// <summary>
        /// Returns false instead of throwing when the identification settings or their SlaveAddress
        /// attribute are absent. SetBusAddress then goes on to the next listed protocol or to its
        /// numeric fallback.
        /// </summary>
        private bool SetAsNodeNumber(MelmeNix.Runtime.BusAddress busAddress, XmlDocument doc, XmlNamespaceManager nsMgr)
        {
            nsMgr.AddNamespace("pss2", FdtCategories.BPAsNameSpace);
            XmlNode identificationSettings = doc.SelectSingleNode("//pnlt:BusInformation/pnlt:ProtocolSpecific/pss2:AS_Interface_Identification_Settings", nsMgr);
            if (identificationSettings != null && identificationSettings.Attributes != null && identificationSettings.Attributes["SlaveAddress"] != null)
            {
                identificationSettings.Attributes["SlaveAddress"].Value = busAddress.BusAddressString;
                this.DtmDataFdt1.BusAddressFdt1 = new[] { new BusAddress(busAddress.BusInformationXml, busAddress.BusAddressString) };
                return true;
            }

            return false;
        }

        /// <summary>
        /// Holds a ReferenceHolder on TaskReferences for the duration of the call. Failures are
        /// logged and returned as null. The finally block calls PostponeDtmCollection on success
        /// and failure, while the holder is still in place.
        /// </summary>
        private string CreateChild(string dtmId, string deviceIdentifierTagXml)
        {
            if(this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return null;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "CreateChild"))
            {
                try
                {
                    return _fdtTopology.CreateChild(dtmId, deviceIdentifierTagXml);
                }
                catch (Exception ex)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase038, ex);
                    return null;
                }
                finally
                {
                    this.DtmContainerManagerFdt1.PostponeDtmCollection();
                }
            }
        }

        /// <summary>
        /// Same guard and reference holder as CreateChild. A failure is logged without its
        /// exception and reported as false.
        /// </summary>
        private bool DeleteChild(string dtmId, string systemTag)
        {
            if (this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return false;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "DeleteChild"))
            {
                try
                {
                    return _fdtTopology.DeleteChild(dtmId, systemTag);
                }
                catch
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase041);
                    return false;
                }
            }
        }

        /// <summary>
        /// Failures are logged without the exception and return an empty string, like a missing
        /// topology manager.
        /// </summary>
        private string GetChildNodes(string dtmId, string systemTag)
        {
            if (this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "GetChildNodes"))
            {
                try
                {
                    return _fdtTopology.GetChildNodes(dtmId, systemTag);
                }
                catch
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase037);
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// The system tag is converted to a Guid and resolved by the reference register. The
        /// interop manager then returns the FDT 1 DTM object for that container, given this
        /// container's SystemTag. The guard tests _fdtTopology, so a missing topology manager
        /// returns null here too, even though the register does the lookup.
        /// </summary>
        private IDtm GetDtmForSystemTag(string systemTag)
        {
            if (this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return null;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "GetDtmForSystemTag"))
            {
                try
                {
                    IDtmContainer dtm = this._dtmReferenceRegister.GetDtmForSystemTag(GuidConverter.StringToGuid(systemTag));
                    return this.IocContainer.Resolve<IDtmInteropManagerFdt1>(true).GetFdt1Dtm(dtm, this.SystemTag);
                }
                catch (Exception ex)
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase042, ex);
                    return null;
                }
                finally
                {
                    // release all dtms that have been loaded again if they are no longer needed and have no other reference holders
                    this.DtmContainerManagerFdt1.PostponeDtmCollection();
                }
            }
        }

        /// <summary>
        /// Parent lookup is delegated to the topology manager. Failures give an empty string, as
        /// with child nodes.
        /// </summary>
        private string GetParentNodes(string systemTag)
        {
            if (this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "GetParentNodes"))
            {
                try
                {
                    return _fdtTopology.GetParentNodes(systemTag);
                }
                catch
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase036);
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Moving is delegated to the topology manager under a reference holder. Failures are
        /// logged and reported as false.
        /// </summary>
        private bool MoveChild(string parentSystemTag, string childSystemTag)
        {
            if (this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase035);
                return false;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "MoveChild"))
            {
                try
                {
                    return _fdtTopology.MoveChild(parentSystemTag, childSystemTag);
                }
                catch
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase040);
                    return false;
                }
            }
        }

        /// <summary>
        /// The errorMessage argument is logged only when the topology manager is missing. Release
        /// failures log DTMContainerBase043 and return false, and PostponeDtmCollection runs
        /// afterwards in every case.
        /// </summary>
        private bool ReleaseDtmForSystemTag(string systemTag, string errorMessage)
        {
            if (this._fdtTopology == null)
            {
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, errorMessage);
                return false;
            }

            using (new ReferenceHolder(this.TaskReferences, this, "GetDtmForSystemTag"))
            {
                try
                {
                    return this._dtmReferenceRegister.ReleaseDtmForSystemTag(GuidConverter.StringToGuid(systemTag));
                }
                catch
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, DtmContainerResources.DTMContainerBase043);
                    return false;
                }
                finally
                {
                    // release all dtms that have been loaded again if they are no longer needed and have no other reference holders
                    this.DtmContainerManagerFdt1.PostponeDtmCollection();
                }
            }
        }
    }
}
