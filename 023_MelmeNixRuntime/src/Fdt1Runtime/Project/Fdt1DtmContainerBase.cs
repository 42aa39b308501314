using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Xml;
using Fdt.Dtm;
using Fdt.Exceptions;
using Fdt.FrameComponent.Utilities;
using Fdt.Interfaces;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.Project.Internal;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Installations.Project.Internal;
using MelmeNix.Runtime.Resources;
using RuntimeFrame;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// This class represents the DTM container. A DTM container is a virtual container for a DTM or BTM. It adapts a
    /// FDT1.2 or FDT1.2.3 compliant DTM or BTM. The container acts as the host for the DTM.
    /// </summary>
    internal abstract class Fdt1DtmContainerBase : DtmContainerBase, IFdtContainer, IDtmEvents, IDtmEvents2, IFdtActiveX, IFdtActiveX2,
                                                   IFdtDialog, IFdtBulkData, IDtmAuditTrailEvents, IFdtTopology, IFdtBtmTopology,
                                                   IDtmRedundancyEvents, IDtmScanEvents, IDtmSingleInstanceDataAccessEvents,
                                                   IDtmSingleDeviceDataAccessEvents
    {
        /// <summary>
        /// DTMTag->DTMTag_Changed ;
        /// </summary>
        internal const string DtmTagChangedEvent = "DTMTAG_Changed";

        /// <summary>
        /// Holds the last parameter XML read from or written to the DTM, with a timestamp that
        /// DtmParameterXmlTimestamp exposes. The constructor sets it to an empty string, and
        /// GetDtmParametersXml treats empty as "not loaded yet" and fetches from the DTM on first
        /// use.
        /// </summary>
        private readonly WithTimestamp<string> _cachedDtmParametersXml = new WithTimestamp<string>(null);
        /// <summary>
        /// Read once in the constructor. When false, UpdateCachedDtmParametersXml stops before it
        /// reads the tag out of the refreshed parameter XML, so tag changes the DTM makes on its
        /// own are not picked up.
        /// </summary>
        private readonly bool _recognizeTagChanges;

        private IFdtBulkData _bulkDataManager;
        private DtmTopologyCallbackManager _topologyCallbackManager;
        private DtmReferenceRegister _referencedDtms;
        /// <summary>
        /// True only when the last GetParameters call returned a non-empty string.
        /// SetDtmParametersXml checks it and pushes parameters to a device DTM only while it is
        /// set.
        /// </summary>
        private bool _validParameterXml;

        #region Construction / initialization

        /// <summary>
        /// Constructor.
        /// </summary>
        protected Fdt1DtmContainerBase(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // Everything starts empty or destroyed here. Initialize must be called before the
            // topology, bulk-data or reference features can work.
            Environment = null;
            Fdt1DtmContainerManager = null;
            DtmState = DTMStateMachineEnum.notExisting;
            ExternalDtmState = DTMStateEnum.destroyed;
            Fdt1Dtm = null;
            _cachedDtmParametersXml.Value = string.Empty;

            // Read the setting if a tag change can be detected - Default: true
            _recognizeTagChanges = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DTMTagChangeAllowed\"]", true);
        }

        /// <summary>
        /// The finalizer runs on the finalizer thread and may run after a failed or partial
        /// Initialize, where _referencedDtms is still null. The catch swallows that case as well as
        /// any COM failure during release.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~Fdt1DtmContainerBase()
        {
            try
            {
                _referencedDtms.ReleaseAllDtms();
            }
            catch (Exception)
            {
                // A finalizer should not throw any exceptions.
            }
        }

        /// <summary>
        /// Stores the manager, the environment and the culture. It creates the bulk-data, topology
        /// and reference helpers only when a frame project is supplied.
        /// </summary>
        public void Initialize(
            Fdt1DtmContainerManager fdt1DtmContainerManager,
            IEnvironment environment,
            FrameProject frameProject, IRuntimeFrame runtimeFrame,
            CultureInfo culture = null)
        {
            // Environment is the only argument checked here. A null manager is accepted but will
            // fail later in the topology helpers that call BlockDtmCollection.
            if (environment == null)
            {
                throw new ArgumentNullException("environment");
            }

            Fdt1DtmContainerManager = fdt1DtmContainerManager;
            Environment = environment;
            // With no explicit culture, this uses the UI culture of the calling thread at the time
            // of initialization, not a later one.
            Culture = culture ?? Thread.CurrentThread.CurrentUICulture;

            // A container with no project keeps null helpers. Each topology callback then logs and
            // returns its empty result, and the bulk-data paths fall back to the temp folder.
            if (frameProject == null)
            {
                return;
            }

            _bulkDataManager = new Fdt1DtmBulkdataManager(this, frameProject);
            var dtmContainerManager = frameProject.DtmContainerManager;
            _topologyCallbackManager = new DtmTopologyCallbackManager(this, frameProject);
            // Holds the DTMs handed out through GetDtmForSystemTag so they can be released one at
            // a time, or all at once in the finalizer.
            _referencedDtms = new DtmReferenceRegister(this, dtmContainerManager);
        }

        public DtmContainerState DtmContainerState { get; protected set; }

        /// <summary>
        /// The DTM type comes from the active device type info. Block DTMs (BTMs) go through the
        /// IBtm* interfaces everywhere below; all others use the IDtm* ones.
        /// </summary>
        internal bool IsBlockDevice
        {
            get
            {
                DtmCategory dtmType = DtmData.DeviceTypeInfo.DTMType;
                return dtmType == DtmCategory.Block;
            }
        }

        /// <summary>
        /// Communication DTMs may carry no bus information of their own. GetBusAddress returns one
        /// empty address for them instead of throwing.
        /// </summary>
        private bool IsCommunicationDevice
        {
            get
            {
                DtmCategory dtmType = DtmData.DeviceTypeInfo.DTMType;
                return dtmType == DtmCategory.Communication;
            }
        }

        internal DTMScanEventHandler ScanResponse { get; set; }

        internal DTMScanEventHandler ScanHardwareResponse { get; set; }

        /// <summary>
        /// DTM state machine state.
        /// </summary>
        internal DTMStateMachineEnum DtmState { get; set; }

        /// <summary>
        /// "DTM Object State".
        /// </summary>
        internal DTMStateEnum ExternalDtmState { get; set; }

        /// <summary>
        /// Lets callers tell whether the cached parameter XML has been replaced since they last
        /// read it.
        /// </summary>
        internal long DtmParameterXmlTimestamp
        {
            get
            {
                return _cachedDtmParametersXml.Timestamp;
            }
        }

        protected DataAccessModeEnum DataAccessMode { get; set; }

        /// <summary>
        /// The Fdt1DtmContainerManager which created this DtmContainer instance.
        /// </summary>
        protected Fdt1DtmContainerManager Fdt1DtmContainerManager { get; private set; }

        /// <summary>
        /// The adapted customer DTM DCOM object instance.
        /// </summary>
        protected IDtm Fdt1Dtm { get; set; }

        protected CultureInfo Culture { get; set; }

        #endregion

        #region IFdtContainer Members

        /// <summary>
        /// IFdtContainer. <br/>
        /// The following function is called by DTM, when XML data of Fdt schemas/namespaces should be used, to provide the
        /// URL/path of the directory the *.xsd files lie in.
        /// </summary>
        /// <returns>URL/path or empty string.</returns>
        public virtual string GetXmlSchemaPath()
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase049);
            // An empty setting yields an empty string, never a bare separator. A non-empty path
            // always ends with a directory separator, so the DTM can append file names to it
            // directly.
            string path = Settings.FdtXmlSchemaPath;
            if(string.IsNullOrEmpty(path))
            {
                return string.Empty;
            }

            try
            {
                if(!path.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.OrdinalIgnoreCase))
                {
                    path += Path.DirectorySeparatorChar;
                }
                return path;
            }
            catch(Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase050 +
                                                     DTMContainerResources.BlankString + ex.Message, ex);
            }
            return string.Empty;
        }

        #endregion

        #region IDtmEvents interface implementation

        /// <summary>
        /// IDtmEvents. <br/>
        /// This callback function is called, when a specific DTM DCOM object has finished its lock request.
        /// A lock request has been started by the Frame Application for reading or writing the platform dependent DTM's
        /// project data.
        /// </summary>
        public virtual bool LockDataSet(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase045);
            return true;
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// This callback function is called, when a specific DTM DCOM object has finished its unlock request.
        /// The unlock request follows the LockDataSet call of the Frame Application.
        /// </summary>
        public virtual bool UnlockDataSet(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase046);
            return true;
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// The Frame Application calls this function to initiate the save process for a specific DTM DCOM object.
        /// </summary>
        public virtual bool SaveRequest(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase047);
            return true;
        }

        public virtual void OnScanResponse(string invokeId, string response)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase088);
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// The callback function informs the Frame Application, when the DTM DCOM objects' parameter data has changed.
        /// </summary>
        public virtual void OnParameterChanged(string systemTag, string parameter)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase001);

            // A system tag that does not match the host is only logged. The cache is still
            // refreshed from this container's own DTM.
            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var message = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "OnParameterChanged",
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
            }

            // Re-reading the parameters may also change the device type info, the cached bus
            // address and the cached tag, and may raise change events for each.
            UpdateCachedDtmParametersXml();
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// The callback function is called in case of asynchronous function calls delivering error messages.
        /// </summary>
        /// <param name="systemTag">The unique identifier of the Device DTM.</param>
        /// <param name="errorMessage">Contains the error message/description.</param>
        public virtual void OnErrorMessage(string systemTag, string errorMessage)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase002, errorMessage);
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// The DTM DCOM object informs the Frame Application about the progress of its download/upload processes.
        /// </summary>
        public virtual void OnProgress(string systemTag, string title, short percent, bool show)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase003);
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// The DTM DCOM object calls this callback function to report, that the upload process has finished.
        /// </summary>
        public virtual void OnUploadFinished(string invokeId, bool success)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase004);
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// The DTM DCOM object calls this callback function to report, that the download process has finished.
        /// </summary>
        public virtual void OnDownloadFinished(string invokeId, bool success)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase005);
        }

        /// <summary>
        /// IDtmEvents. <br/>
        /// Callback function of the DTM DCOM object informing the Frame Application about the closed application.
        /// </summary>
        public virtual void OnApplicationClosed(string invokeId)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase006);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The event is fired by a DTM to indicate that a service at the DTM that usually requires direct communication
        /// with the device should be repeated.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        public virtual void OnFunctionChanged(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase007);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The event is fired by a DTM to indicate that a service at the DTM that usually requires direct communication
        /// with the device should be repeated.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        /// <param name="channelPath">Holds the channel path.</param>
        public virtual void OnChannelFunctionChanged(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase008);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The event is fired when a DTM intends to use the Frame Application to print a report containing information.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        /// <param name="functionCall">Holds a string to be printed.</param>
        public virtual void OnPrint(string systemTag, string functionCall)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase009);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The event indicates that the device is replaced by a device of the same type.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        public virtual void OnNavigation(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase010);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The event is fired when a connected device goes online or offline.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        /// <param name="onlineState">Holds the state.</param>
        public virtual void OnOnlineStateChanged(string systemTag, bool onlineState)
        {
            // The online state is formatted with the invariant culture so the log text does not
            // depend on the user's locale.
            var message = String.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMContainerBase011, onlineState);
            LogEvent(LogEventTypeEnum.fdtInfo, message);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The DTM has become ready to be destroyed.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        public virtual void OnPreparedToRelease(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase012);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The DTM has become ready to be destroyed.
        /// </summary>
        /// <param name="systemTag">Holds the system tag.</param>
        public virtual void OnPreparedToReleaseCommunication(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase014);
        }

        /// <summary>
        /// IDtmEvents2. <br/>
        /// The DTM has finished the requested invokeable method.
        /// </summary>
        /// <param name="invokeId">Returns the ID of the invoked function.</param>
        /// <param name="success">Returns if the method success or not.</param>
        public virtual void OnInvokedFunctionFinished(string invokeId, bool success)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase015);
            // A failed invoked function is logged a second time at info level so it is visible
            // outside FDT trace logging.
            if(!success)
            {
                LogEvent(LogEventTypeEnum.info, DTMContainerResources.IDtmEventsOnInvokedFunctionFinishedReturnedFalse);
            }
        }
        
        /// <summary>
        /// IDtmEvents2. <br/>
        /// The event can be used for testing purposes.
        /// </summary>
        public virtual void OnStateChanged(string systemTag, string xmlDoc)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase075);
        }

        /// <summary>
        /// This explicit implementation is the one the scan interface calls. The public
        /// OnScanResponse above only logs. The handler is copied to a local first so that a
        /// concurrent unsubscribe cannot null it between the check and the call. Handler exceptions
        /// are logged and never returned to the DTM.
        /// </summary>
        void IDtmScanEvents.OnScanResponse(string invokeId, string response)
        {
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase016);
                var scanResponse = ScanResponse;
                if (scanResponse != null)
                {
                    scanResponse(this, invokeId, response);
                }
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, e.Message, e);
            }
        }

        #endregion


        public virtual void OnScanHardwareResponse(string invokeId, string response)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase079);
            try
            {
                // The handler is copied to a local so a concurrent unsubscribe cannot null it
                // between the check and the call. Handler exceptions stay in the host and are
                // never passed back through COM.
                var scanHardwareResponse = ScanHardwareResponse;
                if (scanHardwareResponse != null)
                {
                    scanHardwareResponse(this, invokeId, response);
                }
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, e.Message, e);
            }
        }

        #region IFdtDialog interface implementation

        /// <summary>
        /// IFdtDialog. <br/>
        /// The callback function the DTM DCOM object uses to present user messages within the Frame Application using the
        /// DTM dependent DTM's view. The Frame Application sets the owner of the message box as required by GUI guidelines.
        /// </summary>
        public virtual string UserDialog(string systemTag, string userMessage)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase017);
            // No dialog is shown here. The DTM always gets an empty answer unless a subclass
            // overrides this.
            return string.Empty;
        }

        #endregion

        #region IFdtActiveX interface implementation

        /// <summary>
        /// IFdtActiveX. <br/>
        /// The callback function is used by the DTM DCOM object to request from the Frame Application the opening of an ActiveX
        /// control.
        /// The API name of the requested ActiveX control and some additional data are transferred via the parameter 'functionCall'
        /// to the Frame Application in an XML string representation.
        /// </summary>
        /// <returns>'true' if ActiveX control could be opened: otherwise, 'false' was returned.</returns>
        public virtual bool OpenActiveXControlRequest(string systemTag, string functionCall)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase018);
            return true;
        }

        /// <summary>
        /// IFdtActiveX. <br/>
        /// The DTM DCOM object uses this callback function to close an ActiveX control in the Frame Application.
        /// </summary>
        /// <returns>'true' if ActiveX control could be closed; otherwise, 'false' was returned.</returns>
        public virtual bool CloseActiveXControlRequest(string invokeId)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase019);
            return true;
        }

        #endregion

        #region IFdtActiveX2 interface implementation

        /// <summary>
        /// IFdtActiveX2.
        /// </summary>
        public virtual bool OpenDialogActiveXControlRequest(string systemTag, string functionCall)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase058);
            return true;
        }

        /// <summary>
        /// IFdtActiveX2.
        /// </summary>
        public virtual bool OpenChannelActiveXControlRequest(string channelPath, string functionCall)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase076);
            return true;
        }

        /// <summary>
        /// IFdtActiveX2.
        /// </summary>
        public virtual bool CloseChannelActiveXControlRequest(string invokeId)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase077);
            return true;
        }

        /// <summary>
        /// IFdtActiveX2.
        /// </summary>
        public virtual bool OpenDialogChannelActiveXControlRequest(string channelPath, string functionCall)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase078);
            return true;
        }

        #endregion

        #region IFdtBulkData interface implementation

        /// <summary>
        /// IFdtBulkData. <br/>
        /// The DTM uses this function to get the concrete path for its specific data.
        /// Data may FW upgrade or diagnose data stored in a file on container's system.
        /// </summary>
        string IFdtBulkData.GetInstanceRelatedPath(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase021);
            // Without a project there is no per-instance folder, so the shared temp folder is
            // returned instead.
            string path = null == _bulkDataManager ? Path.GetTempPath() : _bulkDataManager.GetInstanceRelatedPath(systemTag);
            return path;
        }

        /// <summary>
        /// IFdtBulkData. <br/>
        /// The DTM uses this function to get the concrete path for its specific data.
        /// The retrieved path is related not only to the DTM but also to the project.
        /// </summary>
        string IFdtBulkData.GetProjectRelatedPath(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase020);
            // Same fallback as the instance path: without a project, both calls return the same
            // temp folder.
            string path = null == _bulkDataManager ? Path.GetTempPath() : _bulkDataManager.GetProjectRelatedPath(systemTag);
            return path;
        }

        #endregion

        #region IDtmAuditTrailEvents interface implementation

        /// <summary>
        /// IDtmAuditTrailEvents. <br/>
        /// The Frame Application starts a logging transaction.
        /// </summary>
        /// <returns>A boolean indicating the call's success.</returns>
        public virtual bool OnStartTransaction(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase022);
            return true;
        }

        /// <summary>
        /// IDtmAuditTrailEvents. <br/>
        /// The Frame Application hands over the formatted log string to the container.
        /// </summary>
        public virtual void OnAuditTrailEvent(string systemTag, string logEntry)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase023);
        }

        /// <summary>
        /// IDtmAuditTrailEvents. <br/>
        /// The Frame Application informs the container about the end of the actual logging transaction.
        /// </summary>
        /// <returns>A boolean indicating the call's success.</returns>
        public virtual bool OnEndTransaction(string systemTag)
        {
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainerBase024);

            return true;
        }

        #endregion

        #region IFdtTopology interface implementation

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to add a child DTM to its topology. The Frame Application will then instantiate
        /// the DTM with the generated system tag.
        /// </summary>
        /// <param name="deviceType">Identifier of a device type as defined in the DeviceInfo XML structure. Several KeyValuePair pairs are permitted.</param>
        /// <param name="channelPath">Specifies the destination of the new child DTM within the DTM tree structure. Passing an empty value means to insert the channel at the next level below the parent DTM. The string provided includes a list of keys and values serving DTM internal data structures as a hint where to insert the device DTM. Several KeyValuePair pairs are permitted.</param>
        /// <returns>The unique system device tag generated by the Frame Application.</returns>
        string IFdtTopology.CreateChild(string deviceType, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase027);
            return CreateChild(deviceType, channelPath);
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to delete a child DTM from its topology.
        /// </summary>
        /// <param name="systemTag">The unique identifier of the Device DTM to be deleted.</param>
        /// <param name="channelPath">Includes parent node specific information. The path may include KeyValuePair pairs. If an empty string is passed the channel is interpreted as located below the DTM itself. Several KeyValuePair pairs are permitted.</param>
        bool IFdtTopology.DeleteChild(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase028);
            return DeleteChild(systemTag, channelPath);
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to get information about its child nodes.
        /// </summary>
        /// <param name="systemTag">The unique identifier of the parent node.</param>
        /// <param name="channelPath">Includes parent node specific information. The path may include KeyValuePair pairs. If an empty string is passed the channel is interpreted as located below the DTM itself. Several KeyValuePair pairs are permitted.</param>
        /// <returns>The list of child nodes in XML format.</returns>
        string IFdtTopology.GetChildNodes(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase026);
            return (GetChildNodes(systemTag, channelPath));
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to get the Device DTM associated with the system tag provided.
        /// </summary>
        /// <param name="systemTag">The device tag of the Device DTM requested.</param>
        /// <returns>The interface of the Device DTM</returns>
        IDtm IFdtTopology.GetDtmForSystemTag(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase029 + " SystemTag is " + systemTag);
            IDtm idtm = GetDtmForSystemTag(systemTag);

            if(idtm == null)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase029 + " Returning 'null'!");
            }

            // An interop DTM is told which container asked for it, so later calls through it can
            // be attributed to this DTM's system tag.
            if(idtm is Fdt1InteropDtm)
            {
                ((Fdt1InteropDtm)idtm).SetCallerSysetmTag(DtmId);
            }

            return idtm;
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to get information about all IFdtTopology enabled DTMs in the project.
        /// </summary>
        /// <returns>The XML information.</returns>
        string IFdtTopology.GetDtmInfoList()
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase030);
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            // The DTM info list is built in the XML namespace version that matches the FDT version
            // the requesting DTM supports.
            var xmlNamespaceVersion = DtmData.DeviceTypeInfo.SupportedFDTVersion;

            try
            {
                return _topologyCallbackManager.GetDtmInfoList(xmlNamespaceVersion);
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase039, ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to get information about its parent nodes.
        /// </summary>
        /// <param name="systemTag">The unique identifier of the child node.</param>
        /// <returns>A channel path including KeyValuePair pairs of the parent node.</returns>
        string IFdtTopology.GetParentNodes(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase025);
            return GetParentNodes(systemTag);
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to move a node to a new parent node.
        /// </summary>
        /// <param name="systemTag">The unique identifier of the Device DTM to be moved.</param>
        /// <param name="destinationChannelPath">Includes new parent node specific information. The path may include KeyValuePair pairs.</param>
        /// <returns>'true' if the node could be moved, otherwise, 'false' was returned.</returns>
        bool IFdtTopology.MoveChild(string systemTag, string destinationChannelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase031);
            return MoveChild(systemTag, destinationChannelPath);
        }

        /// <summary>
        /// IFdtTopology. <br/>
        /// A DTM generically calls this function to release the Device DTM associated with the system tag provided.
        /// This function should be called each time as soon as the callee no longer needs the Device DTM in order
        /// to be able to release the Device DTM's memory.
        /// </summary>
        /// <param name="systemTag">The device tag of the Device DTM to be released.</param>
        /// <returns>Indicates the completion status of the released Device DTM.</returns>
        bool IFdtTopology.ReleaseDtmForSystemTag(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase032 + " SystemTag is " + systemTag);
            bool success = ReleaseDtmForSystemTag(systemTag, DTMContainerResources.DTMContainerBase032);
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase032 + " Returning " + success.ToString());
            return success;
        }

        #endregion

        #region IFdtBtmTopology interface inplementation

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to delete a child BTM from its topology.
        /// </summary>
        /// <param name="systemTag">Holds the block device's unique identifier.</param>
        /// <param name="channelPath"> Includes parent node specific information. The path may include KeyValuePair pairs. If an empty string is passed the channel is interpreted as located below the DTM itself. Several KeyValuePair pairs are permitted.</param>
        /// <returns>Indicates if the BTM was deleted successfully.</returns>
        bool IFdtBtmTopology.DeleteChild(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase067);
            return DeleteChild(systemTag, channelPath);
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to get information about all IFdtBtmTopology enabled DTMs and BTMs in the project.
        /// </summary>
        string IFdtBtmTopology.GetBtmInfoList()
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase069);
            if(null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            try
            {
                return _topologyCallbackManager.GetBtmInfoList();
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase039, ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to move a block to a new parent node.
        /// </summary>
        /// <param name="systemTag">Holds the block device's unique identifier.</param>
        /// <param name="destinationChannelPath">Includes new parent node specific information. The path may include KeyValuePair pairs.</param>
        /// <returns>Indicates if the BTM was moved successfully.</returns>
        bool IFdtBtmTopology.MoveChild(string systemTag, string destinationChannelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase070);
            return MoveChild(systemTag, destinationChannelPath);
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTMs generically calls this function to add a child BTM to its topology. The Frame Application will then instantiate
        /// the BTM with the generated system tag.
        /// </summary>
        /// <param name="deviceType">Identifier of a device type as defined in the DeviceInfo XML structure. Several KeyValuePair pairs are permitted.</param>
        /// <param name="channelPath">Specifies the destination of the new child BTM within the DTM tree structure. Passing an empty value means to insert the channel at the next level below the parent BTM. The string provided includes a list of keys and values serving DTM internal data structures as a hint where to insert the BTM. Several KeyValuePair pairs are permitted.</param>
        /// <returns>System tag for a new BTM instance.</returns>
        string IFdtBtmTopology.CreateChild(string deviceType, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase066);
            return CreateChild(deviceType, channelPath);
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to get information about its parent nodes.
        /// </summary>
        /// <param name="systemTag">Holds the block device's unique identifier.</param>
        /// <returns>A channel path including KeyValuePair pairs of the parent node.</returns>
        string IFdtBtmTopology.GetParentNodes(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase064);
            return GetParentNodes(systemTag);
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to get information about its child nodes.
        /// </summary>
        /// <param name="systemTag">Holds the block device's unique identifier.</param>
        /// <param name="channelPath">Includes parent node specific information. The path may include KeyValuePair pairs. If an empty string is passed the channel is interpreted as located below the DTM itself. Several KeyValuePair pairs are permitted.</param>
        /// <returns>List of child channels.</returns>
        string IFdtBtmTopology.GetChildNodes(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase065);
            return GetChildNodes(systemTag, channelPath);
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to get the Device DTM associated with the system tag provided.
        /// </summary>
        /// <param name="systemTag">Holds the block device's unique identifier.</param>
        /// <returns>The interface of the BTM.</returns>
        IBtm IFdtBtmTopology.GetBtmForSystemTag(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase068);
            // The direct cast throws InvalidCastException if the found object is not a BTM. A null
            // result passes through unchanged.
            return (IBtm)GetDtmForSystemTag(systemTag);
        }

        /// <summary>
        /// IFdtBtmTopology. <br/>
        /// A BTM generically calls this function to release the Device DTM associated with the system tag provided.
        /// This function should be called each time as soon as the callee no longer needs the Device DTM in order
        /// to be able to release the Device DTM's memory.
        /// </summary>
        /// <param name="systemTag">The device tag of the Device DTM to be released.</param>
        /// <returns>Indicates the completion status of the released Device DTM.</returns>
        bool IFdtBtmTopology.ReleaseBtmForSystemTag(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase071);
            return ReleaseDtmForSystemTag(systemTag, DTMContainerResources.DTMContainerBase071);
        }

        #endregion

        #region IDtmRedundancyEvents

        public bool OnAddedRedundantChild(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase073);
            // Any exception from the event subscribers becomes a false return, so nothing
            // propagates back into the DTM over COM.
            try
            {
                Events.OnRedundantDtmAdded(this, systemTag, DtmId, channelPath);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public bool OnRemovedRedundantChild(string systemTag, string channelPath)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase074);
            // Same as the add case: a subscriber failure is reported to the DTM only as false.
            try
            {
                Events.OnRedundantDtmRemoved(this, systemTag, DtmId, channelPath);
                return true;
            }
            catch
            {
                return false;
            }
        }
        #endregion
                
        public virtual void OnInstanceItemListChanged(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase082);
        }

        public virtual void OnDeviceItemListChanged(string systemTag)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase083);
        }

        public virtual void OnItemListResponse(string invokeId, string response)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase084);
        }

        public virtual void OnReadResponse(string invokeId, string response)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase085);
        }

        public virtual void OnWriteResponse(string invokeId, string response)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase086);
        }

        #region Other public methods

        /// <summary>
        /// The tag is cached on DtmData. The parameter XML is parsed only while that cache is null
        /// or empty, so an empty tag is looked up again on every call.
        /// </summary>
        public string GetDtmTag()
        {
            // Get the tag from the DTM Information, if it has not been cached yet.
            if (string.IsNullOrEmpty(DtmData.XmlParameterTag))
            {
                try
                {
                    XmlNamespaceManager ns;
                    var xmlParameterString = GetDtmParametersXml(out ns).OuterXml;
                    DtmData.XmlParameterTag = XmlFunctions.GetTagFromParameterXml(xmlParameterString, DtmData.DtmCategory);
                }
                catch(Exception ex)
                {
                    // A failed lookup is only logged. The caller then gets whatever is cached,
                    // which may be null or empty.
                    LogEvent(LogEventTypeEnum.warning, ex.Message);
                }
            }
            return DtmData.XmlParameterTag;
        }

        public void SetDtmTag(string newTag, bool informDtm)
        {
            // Compared before the cache is overwritten, so it tells whether the value really
            // differs. This throws if newTag is null.
            bool tagChanged = !newTag.Equals(DtmData.XmlParameterTag, StringComparison.InvariantCulture);

            // Cache the new Tag.
            DtmData.XmlParameterTag = newTag;

            try
            {
                // Set the tag in the DTM Information.
                if(informDtm)
                {
                    XmlNamespaceManager ns;
                    var xmlParameterString = GetDtmParametersXml(out ns).OuterXml;
                    xmlParameterString = XmlFunctions.SetTagInParameterXml(xmlParameterString, newTag, EnumConverter.ConvertDtmCategoryToDtmType(DtmData.DtmCategory));
                    // Writing the parameters re-reads them from the DTM, and that refresh sets
                    // DtmData.XmlParameterTag again. So after this call the cache holds the tag
                    // the DTM actually stored, which may differ from newTag.
                    SetDtmParametersXml(xmlParameterString);
                    SetSystemGuiLabel();
                    var tag = DtmData.XmlParameterTag;
                    // If the DTM stored a different tag than requested, the event reports the
                    // stored one.
                    if (!tag.Equals(newTag))
                    {
                        newTag = tag;
                    }
                    DtmData.TriggerDataChangedEvent(DtmTagChangedEvent, newTag);
                }
            }
            catch(Exception ex)
            {
                // A failed write is only logged. The cached tag keeps newTag even though the DTM
                // may still hold the old one.
                var message = DTMContainerResources.DTMContainerBase055 +
                              DTMContainerResources.BlankString + ex.Message;
                LogEvent(LogEventTypeEnum.warning, message);
            }
            finally
            {
                // Raised whenever the requested tag differed from the cache, even if writing it to
                // the DTM failed.
                if(tagChanged)
                {
                    RaiseDtmDataChangedEvent();
                }
            }
        }

        /// <summary>
        /// Gets the BusInformation node from the DtmInformation and return all underlying BusAddresses (usually only one node and one address within a node).
        /// </summary>
        /// <param name="returnCachedAddress">If <c>true</c>, the method will return the cached bus address of the DTM instead of getting a live bus address from the DTM.</param>
        /// <param name="updateDtmParametersFirst">If <c>true</c>, the method will call the <code>UpdateCachedDtmParametersXml</code> method to fetch dtm parameters from the DTM and caches them. If there was a device access, the SAT will be informed.</param>
        /// <returns>Information about the DTMs bus configuration.</returns>
        public BusAddress[] GetBusAddress(bool returnCachedAddress, bool updateDtmParametersFirst)
        {
            if (updateDtmParametersFirst)
            {
                UpdateCachedDtmParametersXml();
            }

            // The address is read again from the XML when there is no cache, when the caller
            // refuses the cache, or when the parameters were just refreshed. Otherwise the cached
            // array is returned as is.
            if ((DtmData.DeviceBusAddress == null || !returnCachedAddress) || updateDtmParametersFirst)
            {
                XmlNamespaceManager manager;
                var dtmXml = GetDtmParametersXml(out manager);

                // The manager returned by GetDtmParametersXml is replaced, because on the cached
                // path it has no prefixes. The ns and fdt prefixes below must match the FDT 1.2
                // parameter schema URIs.
                manager = new XmlNamespaceManager(dtmXml.NameTable);
                manager.AddNamespace("ns", "x-schema:DTMParameterSchema.xml");
                manager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

                var busInformationNodes = dtmXml.SelectNodes("//ns:BusInformation", manager);
                var tempBusAddresses = XmlFunctions.GetBusAddressesFromBusInformationNode(busInformationNodes, manager);

                // For non-communication DTMs, finding no bus address throws. Communication DTMs
                // get a single empty address instead, and the cache is left untouched.
                if (tempBusAddresses.Length == 0)
                {
                    if (IsCommunicationDevice)
                    {
                        return new[] { new BusAddress(string.Empty, string.Empty) };
                    }

                    var message = DTMContainerResources.DTMContainerBase057;
                    throw new DTMFunctionNotSupportedException(null, DtmId, message);
                }

                DtmData.DeviceBusAddress = tempBusAddresses;

                // The raw BusInformation elements are kept alongside the parsed addresses.
                if (busInformationNodes != null)
                {
                    var newList = new List<string>();
                    foreach (XmlElement item in busInformationNodes)
                        newList.Add(item.OuterXml);
                    DtmData.Fdt1BusInformationNodes = newList;
                }
            }

            return DtmData.DeviceBusAddress;
        }

        /// <summary>
        /// Sets the BusInformation node inside the DtmInformation.
        /// </summary>
        /// <param name="busAddress">Contains the bus information.</param>
        public void SetBusAddress(BusAddress busAddress)
        {
            // Rejects DTMs that cannot accept parameters before anything is changed. Block DTMs
            // need IBtmParameter; all others need IDtmParameter.
            if (IsBlockDevice)
            {
                if(!(Fdt12XDtmObject is IBtmParameter))
                {
                    throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMContainerBase060);
                }
            }
            else if(!(Fdt12XDtmObject is IDtmParameter))
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMContainerBase033);
            }

            XmlNamespaceManager ns;
            var doc = GetDtmParametersXml(out ns);

            // A prefix the manager already holds is remapped here, so these URIs win for the rest
            // of the method.
            ns.AddNamespace("ns", "x-schema:DTMParameterSchema.xml");
            ns.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

            var found = false;

            // Usual s/r style bus addresses!
            var device = "//ns:DtmDevice/ns:BusInformation/ns:SlaveAddress";
            // The plain SlaveAddress and MasterSlaveBus forms are tried first. When both are
            // present, both get the new address, and the cache ends up with the MasterSlaveBus
            // value, which is identical.
            XmlElement newAddressElement = (XmlElement)doc.SelectSingleNode(device, ns);
            if (newAddressElement != null)
            {
                var newAddress = busAddress.BusAddressString;
                newAddressElement.SetAttribute("slaveAddress", newAddress);
                DtmData.DeviceBusAddress = new[] { new BusAddress(String.Empty, newAddress) };
                found = true;
            }

            device = "//ns:DtmDevice/ns:BusInformation/ns:MasterSlaveBus";
            XmlElement newIoAddressElement = (XmlElement)doc.SelectSingleNode(device, ns);
            if (newIoAddressElement != null)
            {
                var newAddress = busAddress.BusAddressString;
                newIoAddressElement.SetAttribute("busAddress", newAddress);
                DtmData.DeviceBusAddress = new[] { new BusAddress(String.Empty, newAddress) };
                found = true;
            }

            // Only when neither standard element exists does the code look at the protocols
            // declared in the document, ensuring a BusInformation element first.
            if(!found)
            {
                var xmlDevice = (XmlElement)doc.SelectSingleNode("//ns:DtmDevice", ns);
                var xmlBusInformation = GetBusInformationElement(xmlDevice, ns);
                var busProtocol = XmlFunctions.GetBusProtocolsAs(doc.OuterXml, Fdt.BusCategory.CategoryType.FitUserDefinedBusCategories);

                // Specific bus system checkups (i. e. offer standard schema forms)
                foreach (Fdt.BusCategory category in busProtocol)
                {
                    var id = category.ProtocolId;

                    // PROFIBUS DP gets a new MasterSlaveBus element appended, because no existing
                    // one was found above.
                    if (FdtCategories.IsProfibusDpvx(id))
                    {
                        var newAddress = busAddress.BusAddressString;
                        var busAddressElement = doc.CreateElement("MasterSlaveBus", "x-schema:DTMParameterSchema.xml");
                        busAddressElement.SetAttribute("busAddress", newAddress);
                        DtmData.DeviceBusAddress = new[] { new BusAddress(string.Empty, newAddress) };
                        xmlBusInformation.AppendChild(busAddressElement);
                        found = true;
                    }
                    else if (id == FdtCategories.CipControlNet || id == FdtCategories.CipDeviceNet)
                    {
                        SetCipBusAddress(busAddress, xmlBusInformation, ns, false);
                        found = true;
                    }
                    else if (id == FdtCategories.CipEthernetIp)
                    {
                        SetCipBusAddress(busAddress, xmlBusInformation, ns, true);
                        found = true;
                    }
                    else if (id == FdtCategories.FfH1)
                    {
                        SetFfh1BusAddress(busAddress, xmlBusInformation, ns);
                        found = true;
                    }
                    else if (id == FdtCategories.FfHse || id == FdtCategories.FfStandardBlockProtocol)
                    {
                        found = true;
                    }
                    else if (id == FdtCategories.ProfiNetIo)
                    {
                        SetProfinetIoBusAddress(busAddress, xmlBusInformation, ns);
                        found = true;
                    }
                    else if (id == FdtCategories.ModbusTcp)
                    {
                        // Modbus address consists of TCP address, TCP port and (optionally) a Modbus Client RTU slave address
                        var modbusAddress = busAddress as ModbusTcpBusAddress;
                        // For Modbus TCP, only the derived type carries the separate port and
                        // slave address, so a plain BusAddress is refused.
                        if(modbusAddress == null)
                        {
                            throw new ArgumentException("The bus address has to be derived from ModbusTcpBusAddress class!", "busAddress");
                        }
                        SetModbusTcpBusAddress(modbusAddress, xmlBusInformation, ns);
                        found = true;
                    }
                    else if (id == FdtCategories.SercosIii)
                    {
                        SetBusAddressForSercosIii(busAddress, doc, ns);
                        found = true;
                    }
                    else if (id == FdtCategories.Asi)
                    {
                        // AS-i is the only protocol that can fail to match. If its Slave element
                        // or slaveAddress attribute is missing, the loop moves on to the next
                        // protocol.
                        found = SetBusAddressForAsi(busAddress, xmlBusInformation, ns);
                    }
                    else if (id == FdtCategories.Interbus)
                    {
                        SetBusAddressForInterbus(busAddress, doc, ns);
                        found = true;
                    }

                    if (found)
                    {
                        break;
                    }
                }

                // Generic filling!
                if (!found)
                {
                    var userDefinedBus = xmlBusInformation.SelectSingleNode("ns:UserDefinedBus", ns);
                    int i;
                    // As a last resort, a SlaveAddress element is added, but only for a numeric
                    // address when no UserDefinedBus is present. Otherwise the document is written
                    // back unchanged and the cached address stays as it was.
                    if (userDefinedBus == null && int.TryParse(busAddress.BusAddressString, out i))
                    {
                        var newAddress = busAddress.BusAddressString;
                        newAddressElement = doc.CreateElement("SlaveAddress", "x-schema:DTMParameterSchema.xml");
                        newAddressElement.SetAttribute("slaveAddress", newAddress);
                        DtmData.DeviceBusAddress = new[] { new BusAddress(String.Empty, newAddress) };
                        xmlBusInformation.AppendChild(newAddressElement);
                    }
                }
            }

            // Always written back, even when no address field was changed. This write validates
            // the XML and refreshes the cache from the DTM.
            SetDtmParametersXml(doc.OuterXml);
        }

        /// <summary>
        /// Provides an interface to the IDtmCustomBusAddress methods so that the UI can get data from the GUI.
        /// </summary>
        /// <returns>The object to be casted as the respective interface.</returns>
        internal ICustomBusAddress GetCustomBusAddress(Guid protocolId, bool fromCache)
        {
            // Unless told to use the cache, this first reloads the parameters from the DTM and
            // re-parses the bus address, so the factory sees current DtmData.
            if(!fromCache)
            {
                GetBusAddress(false, true);
            }
            return Fdt1CustomBusAddressFactory.GetCustomBusAddress(protocolId, DtmData, IocContainer);
        }

        #endregion

        /// <summary>
        /// Passes the window caption of the DTM as system GUI label to the DTM, if the DTM supports it.
        /// </summary>
        internal void SetSystemGuiLabel()
        {
            try
            {
                var dtm2 = Fdt12XDtmObject as IDtm2;
                // Only DTMs implementing IDtm2 accept a label. This is skipped silently without a
                // GUI environment.
                if (dtm2 == null || Environment == null)
                {
                    return;
                }

                var environmentGui = Environment.EnvironmentGui;
                if (environmentGui == null)
                {
                    return;
                }

                string caption = null;
                try
                {
                    // A failure to get the caption counts as no caption, and no label is sent.
                    caption = environmentGui.GetWindowCaption(DtmId, string.Empty, false);
                }
                catch
                {
                    // Without a caption there is no label to pass on.
                }

                if (string.IsNullOrEmpty(caption))
                {
                    return;
                }

                // The template holds an empty systemGuiLabel attribute that is filled in through
                // the DOM below. That way a caption containing quotes or angle brackets is escaped
                // instead of breaking the XML.
                var labelXml = string.Format(CultureInfo.InvariantCulture,
                                             "<?xml version=\"1.0\"?>\r\n<FDT xmlns=\"{0}\" xmlns:fdt=\"{1}\">\r\n    <SystemGuiLabel fdt:systemGuiLabel=\"\" />\r\n</FDT>",
                                             "x-schema:DTMSystemGuiLabelSchema.xml", "x-schema:FDTDataTypesSchema.xml");
                var labelDoc = new XmlDocument();
                var manager = new XmlNamespaceManager(labelDoc.NameTable);
                manager.AddNamespace("ns", "x-schema:DTMSystemGuiLabelSchema.xml");
                manager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
                // The manager was created on this document's name table before loading, so its
                // prefixes resolve against the loaded nodes.
                labelDoc.LoadXml(labelXml);

                var labelNode = labelDoc.SelectSingleNode("//ns:FDT/ns:SystemGuiLabel", manager);
                labelNode.Attributes["fdt:systemGuiLabel"].Value = caption;

                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase080);
                dtm2.SetSystemGuiLabel(labelDoc.OuterXml);
            }
            catch (Exception ex)
            {
                var message = DTMContainerResources.DTMContainerBase080 +
                              DTMContainerResources.BlankString + ex.Message;
                LogEvent(LogEventTypeEnum.warning, message);
            }
        }

        internal string GetDtmInformation(out XmlNamespaceManager namespaceManager)
        {
            // Block DTMs must provide IBtmInformation and device DTMs IDtmInformation. A missing
            // interface throws instead of returning empty.
            if(IsBlockDevice)
            {
                var btmInformation = Fdt12XDtmObject as IBtmInformation;
                if(null == btmInformation)
                {
                    throw new RuntimeFrameException(this, DTMContainerResources.DTMContainerBase059);
                }

                try
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase072);
                    // The returned information is validated before it is passed on. A validation
                    // failure is wrapped with its cause, like any COM error.
                    var information = btmInformation.GetInformation();
                    ValidateXmlData(information, out namespaceManager);
                    return information;
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, DTMContainerResources.DTMContainerBase052, ex);
                }
            }

            var dtmInformation = Fdt12XDtmObject as IDtmInformation;
            if(null == dtmInformation)
            {
                throw new RuntimeFrameException(this, DTMContainerResources.DTMContainerBase051);
            }

            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase044);
                var information = dtmInformation.GetInformation();
                ValidateXmlData(information, out namespaceManager);
                return information;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DTMContainerResources.DTMContainerBase052, ex);
            }
        }

        protected override IDtm GetFdt12XDtm()
        {
            return Fdt1Dtm;
        }

        protected override void LogEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            // Add dtm name if available
            if (null != DtmData)
            {
                var typeInfoProvider = DtmData.DeviceTypeInfo;
                if (null != typeInfoProvider)
                {
                    var dtmName = typeInfoProvider.Name;
                    if (String.IsNullOrEmpty(dtmName))
                    {
                        var typeInfoProvider12X = typeInfoProvider as Fdt12xTypeInfoProvider;
                        if (null != typeInfoProvider12X)
                        {
                            dtmName = typeInfoProvider12X.DtmProgId;
                        }
                    }
                    message = String.Format(CultureInfo.InvariantCulture,
                                            RuntimeFrameResources.LogDTMEventFormattedMessageTemplate,
                                            dtmName, message);
                }
            }

            base.LogEvent(eventType, message, parameters);
        }

        protected XmlDocument GetDtmParametersXml(out XmlNamespaceManager namespaceManager)
        {
            // On a cache miss, this fetches from the DTM and returns the validated document and
            // manager. On a hit, it parses the cache and returns a manager with no namespaces, so
            // callers must add their own prefixes.
            if (string.IsNullOrEmpty(_cachedDtmParametersXml.Value))
            {
                UpdateCachedDtmParametersXml();
                var doc = ValidateXmlData(_cachedDtmParametersXml.Value, out namespaceManager);
                return doc;
            }
            var xmlDocument = new XmlDocument();
            namespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlDocument.LoadXml(_cachedDtmParametersXml.Value);
            return xmlDocument;
        }

        public abstract XmlDocument ValidateXmlData(string xml, out XmlNamespaceManager namespaceManager);

        /// <summary>
        /// Calls the DTM to set the current parameter string.
        /// </summary>
        protected void SetDtmParametersXml(string dtmParametersXml)
        {
            XmlNamespaceManager namespaceManager;
            // Invalid XML throws here, before the DTM or the cache is touched.
            ValidateXmlData(dtmParametersXml, out namespaceManager);

            if(IsBlockDevice)
            {
                var btmParameter = Fdt12XDtmObject as IBtmParameter;
                // A DTM that cannot take parameters still has its cache updated, so later reads in
                // this session see the edited XML.
                if(null == btmParameter)
                {
                    LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainerBase060);
                    _cachedDtmParametersXml.Value = dtmParametersXml;
                    return;
                }

                try
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase061);
                    var setSuccessful = btmParameter.SetParameters("FDT", dtmParametersXml);
                    if(!setSuccessful)
                    {
                        throw new RuntimeFrameException(this, DTMContainerResources.DTMContainerBase062);
                    }
                    // Re-reads right after writing, so the cache holds what the DTM actually kept
                    // and not what was sent.
                    UpdateCachedDtmParametersXml();
                }
                catch (Exception ex)
                {
                    // Every failure, including a false return from SetParameters, reaches the
                    // caller as a DTMException with the original exception inside.
                    throw new DTMException(this, DtmId, DTMContainerResources.DTMContainerBase056, ex);
                }
            }
            else
            {
                var dtmParameter = Fdt12XDtmObject as IDtmParameter;
                if (null == dtmParameter)
                {
                    LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainerBase033);
                    _cachedDtmParametersXml.Value = dtmParametersXml;
                    return;
                }

                try
                {
                    // Parameters are sent only if the last read returned something. Otherwise the
                    // write is skipped and the following refresh falls back to the existing cache
                    // or to generated XML.
                    if (this._validParameterXml)
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase054);
                        var setSuccessful = dtmParameter.SetParameters("FDT", dtmParametersXml);
                        if (!setSuccessful)
                        {
                            throw new RuntimeFrameException(this, DTMContainerResources.DTMContainerBase048);
                        }
                    }
                    // Maybe the above call of SetParameters caused a change from outside to the DTM's internal data,
                    // therefore refresh the cached XML content.
                    UpdateCachedDtmParametersXml();
                }
                catch (Exception ex)
                {
                    throw new DTMException(this, DtmId, DTMContainerResources.DTMContainerBase056, ex);
                }
            }
        }

        /// <summary>
        /// Calls the DTM to update the current parameter string.
        /// Provides a replacement for the parameter string, if it is empty or null.
        /// </summary>
        protected void UpdateCachedDtmParametersXml()
        {
            // An empty string marks a failed or missing read. Exceptions from the DTM or the
            // validator are logged only, and the rest of the method still runs.
            var parameterXml = string.Empty;
            if (IsBlockDevice)
            {
                var btmParameter = Fdt12XDtmObject as IBtmParameter;
                if(null == btmParameter)
                {
                    LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainerBase060);
                }
                else
                {
                    try 
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase063);
                        parameterXml = btmParameter.GetParameters("FDT");
                        XmlNamespaceManager namespaceManager;
                        // Validation failure is logged, but parameterXml keeps the unvalidated
                        // text and is still accepted as valid below.
                        FDTValidator.ValidateXmlDataDocument(parameterXml, out namespaceManager);
                    }
                    catch (Exception ex)
                    {
                        var message = DTMContainerResources.DTMContainerBase034 + DTMContainerResources.BlankString + ex.Message;
                        LogEvent(LogEventTypeEnum.exception, message, ex);
                    }
                }
            }
            else
            {
                var dtmParameter = Fdt12XDtmObject as IDtmParameter;
                if (null == dtmParameter)
                {
                    LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainerBase033);
                }
                else
                {
                    try 
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase053);
                        parameterXml = dtmParameter.GetParameters("FDT");
                        XmlNamespaceManager namespaceManager;
                        FDTValidator.ValidateXmlDataDocument(parameterXml, out namespaceManager);
                    }
                    catch (Exception ex)
                    {
                        var message = DTMContainerResources.DTMContainerBase034 + DTMContainerResources.BlankString + ex.Message;
                        LogEvent(LogEventTypeEnum.exception, message, ex);
                    }
                }
            }

            // Valid means non-empty only. Content that failed validation still counts as valid
            // here.
            this._validParameterXml = (!string.IsNullOrEmpty(parameterXml));

            var fdt12XTypeInfoProvider = DtmData.DeviceTypeInfo as Fdt12xTypeInfoProvider;

            // If we received no XmlParameter, try to use the DTMInformation...
            if (this._validParameterXml)
            {
                _cachedDtmParametersXml.Value = parameterXml;
            }
            else if (string.IsNullOrEmpty(_cachedDtmParametersXml.Value))
            {
                if (null != fdt12XTypeInfoProvider)
                {
                    if (IsBlockDevice)
                    {
                        var information = fdt12XTypeInfoProvider.XmlDeviceTypeInfo;
                        _cachedDtmParametersXml.Value = XmlFunctions.CreateBtmParametersXml(
                            information, "persistent", "default");
                    }
                    else
                    {
                        var information = fdt12XTypeInfoProvider.XmlDeviceTypeInfo;
                        _cachedDtmParametersXml.Value = XmlFunctions.CreateDtmParametersXml(
                            information, "persistent", "default");
                    }
                }
            }

            // Try to extract device type information from the parameter XML
            var devTypeInfoFromXmlParams = string.Empty;
            try
            {
                var xmlDoc = new System.Xml.XmlDocument();
                // A null cache leaves the document empty, so no node is found and the missing node
                // is logged as an error.
                if (_cachedDtmParametersXml.Value != null)
                {
                    xmlDoc.LoadXml(_cachedDtmParametersXml.Value);
                }
                var nsManager = new XmlNamespaceManager(xmlDoc.NameTable);
                nsManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
                string xmlPath;
                if (IsBlockDevice)
                {
                    nsManager.AddNamespace("btm", "x-schema:BtmDataTypesSchema.xml");
                    xmlPath = "//btm:BtmBlockType";
                }
                else
                {
                    xmlPath = "//fdt:DtmDeviceType";
                }
                var devInfoNode = xmlDoc.SelectSingleNode(xmlPath, nsManager);
                if (null == devInfoNode)
                {
                    LogEvent(LogEventTypeEnum.error, DTMContainerResources.DTMContainerBase087);
                }
                else
                {
                    devTypeInfoFromXmlParams = devInfoNode.OuterXml;
                }
            }
            catch
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase087);
            }

            // Check if the device type was updated
            if (!string.IsNullOrEmpty(devTypeInfoFromXmlParams) && null != fdt12XTypeInfoProvider)
            {
                var deviceTypeInfoChanged = false;
                var devTypeInfoFromXmlParamsProvider = new Fdt12xTypeInfoProvider(fdt12XTypeInfoProvider.DTMType, fdt12XTypeInfoProvider.DtmProgId, devTypeInfoFromXmlParams, fdt12XTypeInfoProvider.SupportedFDTVersion);
                if (devTypeInfoFromXmlParamsProvider.CompareTo(fdt12XTypeInfoProvider) != 0)
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, "Changing DeviceTypeInfo while updating parameters XML.");

                    // The switch is validated only when the setting asks for it, and even a failed
                    // validation just warns. The new type info is applied either way.
                    var validateDeviceTypeChanges = Settings.GetValidateDeviceTypeChanges(false);
                    if (validateDeviceTypeChanges)
                    {
                        bool success = ValidateDeviceType(fdt12XTypeInfoProvider.DtmProgId, devTypeInfoFromXmlParamsProvider);
                        if (!success)
                        {
                            LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMContainerBase090);
                        }
                    }
                    DtmData.UpdateActiveDeviceTypeInfo(devTypeInfoFromXmlParamsProvider);
                    fdt12XTypeInfoProvider = DtmData.DeviceTypeInfo as Fdt12xTypeInfoProvider;
                    deviceTypeInfoChanged = true;
                    RaiseDtmDeviceTypeInfoChangedEvent();
                }
                // Check if DTM icon has changed
                if (devTypeInfoFromXmlParamsProvider.Icon != fdt12XTypeInfoProvider.Icon &&
                    !deviceTypeInfoChanged)
                {
                    DtmData.UpdateActiveDeviceTypeInfo(devTypeInfoFromXmlParamsProvider);
                    fdt12XTypeInfoProvider = DtmData.DeviceTypeInfo as Fdt12xTypeInfoProvider;
                    deviceTypeInfoChanged = true;
                    RaiseDtmDeviceTypeInfoChangedEvent();
                }
            }

            // The bus address is re-parsed from the refreshed cache without a second fetch. A
            // change raises OnDtmChanged.
            UpdateCachedBusAddress(false);

            if(!_recognizeTagChanges)
            {
                return;
            }

            // The tag from the new XML is cached without writing it back. SetDtmTag raises the
            // data-changed event if it differs from the old cached tag.
            string tag = XmlFunctions.GetTagFromParameterXml(_cachedDtmParametersXml.Value, DtmData.DtmCategory);
            SetDtmTag(tag, false);
        }

        protected void UpdateCachedBusAddress(bool updateDtmParametersFirst)
        {
            try 
            {
                var oldBusAddress = DtmData.DeviceBusAddress;
                GetBusAddress(false, updateDtmParametersFirst);
                var newBusAddress = DtmData.DeviceBusAddress;

                // The first fill of the cache, or a failed parse, raises no change event.
                if (oldBusAddress == null || newBusAddress == null)
                    return;

                var addressChanged = !(oldBusAddress.Length == newBusAddress.Length);

                // Compare the neutral forms of the bus information, so a mere change of the format is not taken as a new address.
                if(!addressChanged)
                {
                    // The Add call throws if two old addresses have the same neutral form. That
                    // exception falls into the outer catch, so no change is reported.
                    var xmlEntry = new System.Collections.Hashtable();

                    foreach(var busInfo in oldBusAddress)
                    {
                        xmlEntry.Add(XmlFunctions.GetNeutralFormOf(busInfo.BusInformationXml), busInfo);
                    }

                    foreach (BusAddress item in newBusAddress)
                    {
                        if(!xmlEntry.Contains(XmlFunctions.GetNeutralFormOf(item.BusInformationXml)))
                        {
                            addressChanged = true;
                            // Only the first differing new address is recorded as the current
                            // address string, and only on the concrete DtmData type.
                            var oemFdtDtmData = DtmData as DtmData;
                            if (oemFdtDtmData == null)
                            {
                                break;
                            }
                            oemFdtDtmData.CurrentBusAddressString = item.BusAddressString;
                            break;
                        }
                    }
                }

                if(addressChanged)
                {
                    Events.OnDtmChanged(this, DtmId);
                }
            }
            catch
            {
                // ignored
            }
        }

        protected void RaiseDtmDataChangedEvent()
        {
            // Change events are suppressed while the container is being disposed.
            if(DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
            {
                Events.OnDtmChanged(this, DtmId);
            }
        }

        protected void RaiseDtmDeviceTypeInfoChangedEvent()
        {
            Events.OnDtmDeviceTypeInfoChanged(this, DtmId);
        }

        private static XmlElement GetBusInformationElement(XmlNode xmlDevice, XmlNamespaceManager namespaceManager)
        {
            // An existing BusInformation element is reused. A new one is placed after
            // ChannelReferences, or before InternalTopology or ExportedVariables, or else at the
            // end. This keeps the child order the parameter schema expects.
            var xmlBusInformation = (XmlElement)xmlDevice.SelectSingleNode("ns:BusInformation", namespaceManager);
            if (xmlBusInformation != null)
            {
                return xmlBusInformation;
            }

            xmlBusInformation = xmlDevice.OwnerDocument.CreateElement("BusInformation", "x-schema:DTMParameterSchema.xml");

            var xmlSibling = xmlDevice.SelectSingleNode("fdt:ChannelReferences", namespaceManager);
            if (xmlSibling != null)
            {
                xmlDevice.InsertAfter(xmlBusInformation, xmlSibling);
                return xmlBusInformation;
            }

            xmlSibling = xmlDevice.SelectSingleNode("ns:InternalTopology", namespaceManager);
            if(xmlSibling != null)
            {
                xmlDevice.InsertBefore(xmlBusInformation, xmlSibling);
                return xmlBusInformation;
            }

            xmlSibling = xmlDevice.SelectSingleNode("ns:ExportedVariables", namespaceManager);
            if (xmlSibling != null)
            {
                xmlDevice.InsertBefore(xmlBusInformation, xmlSibling);
                return xmlBusInformation;
            }

            xmlDevice.AppendChild(xmlBusInformation);
            return xmlBusInformation;
        }

        private bool ValidateDeviceType(string progId, Fdt12xTypeInfoProvider fdt12XTypeInfoProvider)
        {
            try
            {
                XmlNamespaceManager manager;
                // The manager from GetDtmInformation is reused, so its namespaces carry over. Only
                // fdt and btm are ensured here.
                var information = GetDtmInformation(out manager);
                var xmlDoc = new XmlDocument();
                if (information != null)
                {
                    xmlDoc.LoadXml(information);
                }

                manager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

                string xmlPath;
                if (IsBlockDevice)
                {
                    manager.AddNamespace("btm", "x-schema:BtmDataTypesSchema.xml");
                    xmlPath = "//btm:BtmBlockType";
                }
                else
                {
                    xmlPath = "//fdt:DtmDeviceType";
                }

                // Select all DTM and Device Type nodes which contain appropriate Type->ProgID information!
                var progInfoList = xmlDoc.SelectNodes(xmlPath, manager);
                // The new device type is accepted if any device type listed in the DTM's own
                // information compares equal to it. That comparison uses the current ProgID.
                foreach (XmlNode singleDeviceTypeNode in progInfoList)
                {
                    var devTypeInfoProvider = new Fdt12xTypeInfoProvider(DtmData.DeviceTypeInfo.DTMType, progId, singleDeviceTypeNode.OuterXml, DtmData.DeviceTypeInfo.SupportedFDTVersion);
                    if(devTypeInfoProvider.CompareTo(fdt12XTypeInfoProvider) == 0)
                    {
                        return true;
                    }
                }
                return false;
            }
            catch(Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase089, ex.ToString());
                return false;
            }
        }

        private void SetCipBusAddress(BusAddress newAddress, XmlNode xmlBusInformation, XmlNamespaceManager namespaceManager, bool extended)
        {
            var addressString = newAddress.BusAddressString;
            var identifier = extended ? "ExtendedIdentifier" : "ShortIdentifier";
            var attribute = extended ? "extendedIdentifier" : "shortIdentifier";

            namespaceManager.AddNamespace("cip", "x-schema:DTMCIPDataTypeSchema.xml");
            namespaceManager.AddNamespace("cippar", "x-schema:FDTCIPDTMParameterSchema.xml");

            // Extended selects EtherNet/IP's ExtendedIdentifier; otherwise ControlNet and
            // DeviceNet use ShortIdentifier. The node and its attribute must already exist, or
            // this throws.
            var path = string.Format(CultureInfo.InvariantCulture, "ns:UserDefinedBus/cippar:CIPNode/cip:CIPNodeID/cip:{0}", identifier);
            var node = xmlBusInformation.SelectSingleNode(path, namespaceManager);
            node.Attributes[attribute].Value = addressString;
            DtmData.DeviceBusAddress = new [] { new BusAddress(xmlBusInformation.InnerXml, addressString) };
        }

        private void SetProfinetIoBusAddress(BusAddress newAddress, XmlNode xmlBusInformation, XmlNamespaceManager namespaceManager)
        {
            var addressString = newAddress.BusAddressString;
            // The address is nameOfStation alone, or five ';'-separated fields:
            // name;ip;mask;gateway;mac. An empty mac keeps the existing value. Any other field
            // count updates only the station name.
            var splittedAddress = addressString.Split(';');
            namespaceManager.AddNamespace("pnio", "x-schema:FDTProfinetIOParameterSchema.xml");

            var path = "ns:UserDefinedBus/pnio:DeviceList/pnio:Network";
            var node = xmlBusInformation.SelectSingleNode(path, namespaceManager);
            node.Attributes["nameOfStation"].Value = splittedAddress[0];
            if (splittedAddress.Length == 5)
            {
                node.Attributes["ipAddress"].Value = splittedAddress[1];
                node.Attributes["ipSubnetMask"].Value = splittedAddress[2];
                node.Attributes["ipDefaultGateway"].Value = splittedAddress[3];
                if (!string.IsNullOrEmpty(splittedAddress[4]))
                {
                    node.Attributes["macAddress"].Value = splittedAddress[4];
                }
            }

            DtmData.DeviceBusAddress = new [] { new BusAddress(xmlBusInformation.InnerXml, addressString) };
        }

        private void SetBusAddressForInterbus(BusAddress busAddress, XmlDocument xmlDoc, XmlNamespaceManager namespaceManager)
        {
            var addressString = busAddress.BusAddressString;
            var splittedAddress = addressString.Split(';');
            namespaceManager.AddNamespace("interbus", "x-schema:#inlineSchema");

            var path = "//ns:DtmDevice/ns:BusInformation/ns:UserDefinedBus/interbus:Address";
            var node = xmlDoc.SelectSingleNode(path, namespaceManager);
            node.Attributes["systemNumber"].Value = splittedAddress[0];
            node.Attributes["segmentNumber"].Value = splittedAddress[1];
            node.Attributes["positionNumber"].Value = splittedAddress[2];

            DtmData.DeviceBusAddress = new [] { new BusAddress(xmlDoc.InnerXml, addressString) };
        }

        private void SetModbusTcpBusAddress(ModbusTcpBusAddress newAddress, XmlNode xmlBusInformation, XmlNamespaceManager namespaceManager)
        {
            var tcpAddressString = newAddress.TcpAddress;
            var portString = newAddress.TcpPort;
            var slaveAddressString = newAddress.SlaveAddress;

            namespaceManager.AddNamespace("mod", "x-schema:FDTModbusAddressSchema.xml");
            namespaceManager.AddNamespace("mod2", "x-schema:#inlineSchema");

            // Either the schema-based or the inline-schema ModbusTCP element is accepted. A
            // missing port or slave attribute is created only when a value is given, and an
            // existing one is overwritten even with an empty value.
            var path = "ns:UserDefinedBus/mod:ModbusTCP | ns:UserDefinedBus/mod2:ModbusTCP";
            var node = xmlBusInformation.SelectSingleNode(path, namespaceManager);
            node.Attributes["tcpAddress"].Value = tcpAddressString;
            var attribute = node.Attributes["tcpPort"];
            if (attribute == null && !string.IsNullOrEmpty(portString))
            {
                attribute = node.OwnerDocument.CreateAttribute("tcpPort");
                node.Attributes.Append(attribute);
            }
            if (attribute != null)
            {
                attribute.Value = portString;
            }
            attribute = node.Attributes["slaveAddress"];
            if (attribute == null && !string.IsNullOrEmpty(slaveAddressString))
            {
                attribute = node.OwnerDocument.CreateAttribute("slaveAddress");
                node.Attributes.Append(attribute);
            }
            if (attribute != null)
            {
                attribute.Value = slaveAddressString;
            }

            DtmData.DeviceBusAddress = new [] { new ModbusTcpBusAddress(xmlBusInformation.OuterXml, tcpAddressString, portString, slaveAddressString) };
        }

        private void SetFfh1BusAddress(BusAddress newAddress, XmlNode xmlBusInformation, XmlNamespaceManager namespaceManager)
        {
            var addressString = newAddress.BusAddressString;
            namespaceManager.AddNamespace("ffh", "x-schema:FdtFFH1ManagementSchema.xml");
            var path = "ns:UserDefinedBus//ffh:ThisNode";
            var node = xmlBusInformation.SelectSingleNode(path, namespaceManager);
            // The ThisNode element may sit at any depth under UserDefinedBus, but it and its
            // thisNode attribute must exist.
            node.Attributes["thisNode"].Value = addressString;
            DtmData.DeviceBusAddress = new [] { new BusAddress(xmlBusInformation.InnerXml, addressString) };
        }

        private void SetBusAddressForSercosIii(BusAddress busAddress, XmlDocument parameterXmlBusInformation, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("sercos", "x-schema:FDTSERCOSParameterSchema.xml");
            var path = "//ns:DtmDevice/ns:BusInformation/ns:UserDefinedBus//sercos:SercosIIIDevice//sercos:SlaveList//sercos:Slave";
            // The search runs from the document root, and the first Slave found gets the address.
            // The cached address reuses the bus information XML from the argument rather than the
            // edited document.
            var node = parameterXmlBusInformation.SelectSingleNode(path, namespaceManager);
            node.Attributes["sercosAddress"].Value = busAddress.BusAddressString;
            DtmData.DeviceBusAddress = new [] { new BusAddress(busAddress.BusInformationXml, busAddress.BusAddressString) };
        }

        private bool SetBusAddressForAsi(BusAddress busAddress, XmlNode parameterXmlBusInformation, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("asi", "x-schema:#inlineSchema");
            var node = parameterXmlBusInformation.SelectSingleNode("ns:UserDefinedBus/asi:Slave", namespaceManager);
            // Returns false instead of throwing when the AS-i slave element or attribute is
            // missing, so the protocol loop can try the next category.
            if (null != node && null != node.Attributes && null != node.Attributes["slaveAddress"])
            {
                node.Attributes["slaveAddress"].Value = busAddress.BusAddressString;
                DtmData.DeviceBusAddress = new[] { new BusAddress(busAddress.BusInformationXml, busAddress.BusAddressString) };
                return true;
            }
            return false;
        }

        #region IFdtTopology and IFdtBtmTopology callback helper

        private string CreateChild(string deviceType, string channelPath)
        {
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return null;
            }

            // The reference holder is kept for the whole call. The finally releases the manager's
            // block after every attempt, even a failed one.
            using (new ReferenceHolder(TaskReferences, this, "CreateChild"))
            {
                try
                {
                    var info = _topologyCallbackManager.CreateChild(deviceType, channelPath);
                    return info;
                }
                catch (Exception e)
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase038, e);
                    return null;
                }
                finally
                {
                    Fdt1DtmContainerManager.BlockDtmCollection();
                }
            }
        }

        private bool DeleteChild(string systemTag, string channelPath)
        {
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return false;
            }

            using (new ReferenceHolder(TaskReferences, this, "CreateChild"))
            {
                try
                {
                    var state = _topologyCallbackManager.DeleteChild(systemTag, channelPath);
                    return state;
                }
                catch
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase041);
                    return false;
                }
            }
        }

        private string GetChildNodes(string systemTag, string channelPath)
        {
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            using (new ReferenceHolder(TaskReferences, this, "CreateChild"))
            {
                try
                {
                    var children = _topologyCallbackManager.GetChildNodes(systemTag, channelPath);
                    return children;
                }
                catch
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase037);
                    return string.Empty;
                }
            }
        }

        private IDtm GetDtmForSystemTag(string systemTag)
        {
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return null;
            }

            using (new ReferenceHolder(TaskReferences, this, "GetDtmForSystemTag"))
            {
                try
                {
                    // The direct cast throws if the register returns something other than a
                    // container. That exception is logged and null is returned.
                    var dtm = (DtmContainerBase)_referencedDtms.GetDtmForSystemTag(systemTag);
                    // Ensure the fdtContainer initialized when start is running asynchronously.
                    // The function IDtmInformation.GetInformation must be called after the fdtContainer initialized.
                    var fdt1DtmContainer = dtm as Fdt1DtmContainer;
                    if (fdt1DtmContainer != null)
                    {
                        // A container that is still starting asynchronously is waited on, so the
                        // returned DTM is initialized before the caller uses GetInformation.
                        fdt1DtmContainer.WaitWhileStarting(false);
                    }
                    return dtm.Fdt12XDtmObject;
                }
                catch (Exception e)
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase042, e);
                    return null;
                }
                finally
                {
                    Fdt1DtmContainerManager.BlockDtmCollection();
                }
            }
        }

        private string GetParentNodes(string systemTag)
        {
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return string.Empty;
            }

            using (new ReferenceHolder(TaskReferences, this, "CreateChild"))
            {
                try
                {
                    var parent = _topologyCallbackManager.GetParentNodes(systemTag);
                    return parent;
                }
                catch
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase036);
                    return string.Empty;
                }
            }
        }

        private bool MoveChild(string systemTag, string destinationChannelPath)
        {
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase035);
                return false;
            }

            using (new ReferenceHolder(TaskReferences, this, "CreateChild"))
            {
                try
                {
                    var state = _topologyCallbackManager.MoveChild(systemTag, destinationChannelPath);
                    return state;
                }
                catch
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase040);
                    return false;
                }
            }
        }

        private bool ReleaseDtmForSystemTag(string systemTag, string logMessage)
        {
            // A missing topology manager logs the message supplied by the caller, so the DTM and
            // BTM release callbacks can be told apart in the log.
            if (null == _topologyCallbackManager)
            {
                LogEvent(LogEventTypeEnum.exception, logMessage);
                return false;
            }

            using (new ReferenceHolder(TaskReferences, this, "GetDtmForSystemTag"))
            {
                try
                {
                    return _referencedDtms.ReleaseDtmForSystemTag(systemTag);
                }
                catch
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase043);
                    return false;
                }
                finally
                {
                    Fdt1DtmContainerManager.BlockDtmCollection();
                }
            }
        }

        #endregion
    }
}
