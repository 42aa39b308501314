using FdtDTMRuntime;
using Ralronex.Fdt100;
using MelmeNix.Runtime;
using MelmeNix.Runtime.ComponentImplementation.Dtm;
using MelmeNix.Runtime.ComponentImplementation.Dtm.Sorting;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter;
using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization.Schemas;
using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Serialization.Schemas;
using MelmeNix.Runtime.Fdt1Runtime.Dtm;
using MelmeNix.Runtime.Fdt1Runtime.InteractionObjects;
using MelmeNix.Runtime.Resources;
using System;
using System.Globalization;
using System.Xml;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Object proxy for <see cref="Fdt1CommChannelProxy"/>.
    /// </summary>
    internal class Fdt1CommChannelProxy : Fdt1ChannelProxyBase,
                                          IFDT12xCommChannelProxy,
                                          IProxyBaseFunctions
    {
        #region Event handlers & fields

        #region Event handlers

        #region DisposedEvent handler methods

        /// <summary>
        /// When the container is disposed, the proxy detaches its own handlers so the dead
        /// container no longer holds a reference to this channel.
        /// </summary>
        private void HandleContainerDisposedEvent(object sender)
        {
            UnregisterFromDtmContainerEvents();
        }

        #endregion DisposedEvent handler methods

        #region IFdtEvents event methods

        /// <summary>
        /// Forwards the container's channel-function notification to this proxy's subscribers, with
        /// the proxy as sender in place of the container.
        /// </summary>
        private void HandleDtmChannelFunctionChangedEvent(object sender, string dtmId, string channelPath)
        {
            _events.OnDtmChannelFunctionChanged(this, dtmId, channelPath);
        }

        #endregion IFdtEvents event methods

        #endregion Event handlers

        #region Event connection handlers

        /// <summary>
        /// Must remove exactly the handlers that RegisterForDtmContainerEvents added. It does
        /// nothing when no container is set, so calling it twice, once from Dispose and once from
        /// the disposed event, is harmless.
        /// </summary>
        private void UnregisterFromDtmContainerEvents()
        {
            if (Fdt1DtmContainer == null)
            {
                return;
            }

            DTMProxyEvents containerEvents = Fdt1DtmContainer.Events;

            // Container events on IFdtEvents
            containerEvents.DTMChannelFunctionChanged -= this.HandleDtmChannelFunctionChangedEvent;

            // Container events on IFdtContainer
            containerEvents.Disposed -= this.HandleContainerDisposedEvent;
        }

        private void RegisterForDtmContainerEvents()
        {
            if (Fdt1DtmContainer == null)
            {
                return;
            }

            DTMProxyEvents containerEvents = Fdt1DtmContainer.Events;

            // Container events on IFdtEvents
            containerEvents.DTMChannelFunctionChanged += this.HandleDtmChannelFunctionChangedEvent;

            // Container events on IFdtContainer
            containerEvents.Disposed += this.HandleContainerDisposedEvent;
        }

        /// <summary>
        /// Pairs with UnregisterScanEvents. Every path that ends a scan early, by error or by a
        /// successful cancel, calls the unregister side.
        /// </summary>
        private void RegisterScanEvents()
        {
            if (_scanManager != null)
            {
                _scanManager.RegisterScan();
            }
        }

        private void UnregisterScanEvents()
        {
            if (_scanManager != null)
            {
                _scanManager.UnregisterScan();
            }
        }

        #endregion Event connection handlers

        #endregion Event handlers & fields

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="fdt1DtmProxy"></param>
        /// <param name="dtmChannel"></param>
        /// <param name="channelId"></param>
        /// <param name="channelInformation"></param>
        public Fdt1CommChannelProxy(Fdt1DtmProxy fdt1DtmProxy, IFdtCommunication dtmChannel, string channelId, string channelInformation, BaseAspects baseAspects)
            : base(fdt1DtmProxy.Fdt1DtmContainer, dtmChannel as IFdtChannel, channelId, channelInformation, baseAspects)
        {
            // The event holder is created before anything can register, so the forwarding handler
            // never sees a null _events.
            _events = new CommChannelProxyEvents();

            _fdt1DtmProxy = fdt1DtmProxy;
            // The scan manager gets the same container and channel as the base class, so scans and
            // function calls go through one channel object.
            _scanManager = new ScanManager(this, fdt1DtmProxy.Fdt1DtmContainer, dtmChannel as IFdtChannel);

            // Registration runs last so that no container event reaches a half-built proxy.
            RegisterForDtmContainerEvents();
        }

        #region ICommChannelProxy members
        /// <summary>
        /// Returns the protocols this communication channel supports.
        /// </summary>
        Fdt.BusCategory[] ICommChannelProxy.SupportedProtocols
        {
            get
            {
                return GetSupportedProtocols();
            }
        }

        /// <summary>
        /// Property to get the FDT 1.2.x FdtChannel object.
        /// </summary>
        IFdtCommunication IFDT12xCommChannelProxy.FDTChannel
        {
            get
            {
                // The base class stores the channel as IFdtChannel. When the DTM object does not
                // also implement IFdtCommunication, the cast yields null and the getter throws
                // rather than handing back null.
                var fdtCommunication = FdtChannel as IFdtCommunication;
                if (fdtCommunication == null)
                {
                    string infoText = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy004, ChannelId);
                    throw new DTMFunctionNotSupportedException(this, Fdt1DtmContainer.DtmId, infoText);
                }
                return fdtCommunication;
            }
        }

        /// <summary>
        /// Provides the path to this channel within the channel tree of the DTM.
        /// </summary>
        string IFDT12xCommChannelProxy.ChannelPath
        {
            get
            {
                return ChannelPath;
            }
        }

        string ICommChannelProxy.ChannelID
        {
            get
            {
                return ChannelId;
            }
        }

        string ICommChannelProxy.ChannelLabel
        {
            get
            {
                // The label deliberately returns the channel id, so label and id are always equal
                // for this proxy type.
                return ChannelId;
            }
        }

        private readonly CommChannelProxyEvents _events;
        CommChannelProxyEvents ICommChannelProxy.Events
        {
            get
            {
                return _events;
            }
        }

        #region FDT1FunctionDescriptions
        /// <summary>
        /// Collects function descriptions from the communication channel.
        /// </summary>
        public string FDTXmlFunctions
        {
            get
            {
                try
                {
                    // GetChannelFunctions may return null when the channel has no ActiveX
                    // information. That null is passed through to the caller and is not reported
                    // as an error.
                    return GetChannelFunctions();
                }
                catch (Exception e)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy006, e);
                }
            }
        }
        #endregion FDT1FunctionDescriptions

        #region FDT2FunctionDescriptions
        /// <summary>
        /// Gets function descriptions of a communication channel.
        /// </summary>
        /// <returns><see cref="Fdt.Dtm.Functions.FunctionInfo"/>.</returns>
        Fdt.Dtm.Functions.FunctionInfo IProxyBaseFunctions.DTMFunctions
        {
            get
            {
                var xmlFunctions = new Fdt.Dtm.Functions.FunctionInfo();
                var serializer = new DtmChannelFunctionsSchema();
                // This parses the same function XML again on every access, so each read triggers a
                // new call into the DTM.
                serializer.ParseFdtElement(this.FDTXmlFunctions, xmlFunctions);
                return xmlFunctions;
            }
        }
        #endregion FDT2FunctionDescriptions

        /// <summary>
        /// Gets the default function identifier of the channel.
        /// </summary>
        /// <returns>The function identifier.</returns>
        public string DefaultFunctionId
        {
            get
            {
                string xml = GetChannelFunctions();
                if (xml == null)
                {
                    return null;
                }

                // This is the app-config switch that turns off detection of an optional default
                // function. It is false when the key is absent.
                bool fromAppConfig = Settings.GetSetting(@"configuration/appSettings/settings/add[@key = ""DoNotDetectOptionalDefaultFunctionId""]", false);

                if (fromAppConfig)
                {
                    LogEvent(LogEventTypeEnum.info, "No optional default function ID will be detected!");
                }

                // Any DTM state from dsIdle upward counts as the process phase. This relies on the
                // order of DtmStateEnum.
                bool isProcessphase = (Fdt1DtmContainer.DtmState >= DtmStateEnum.dsIdle);

                XmlElement node;
                string retValue = XmlFunctions.GetDefaultChannelFunctionId(xml, isProcessphase, out node, fromAppConfig);

                return retValue;
            }
        }

        #region Reports
        /// <summary>
        /// Gets the available reports of the channel.
        /// </summary>
        public Fdt.Dtm.Reporting.ReportInfo AvailableReports
        {
            get
            {
                var xmlReports = new Fdt.Dtm.Reporting.ReportInfo();
                var serializer = new DtmReportsSchema();
                // Reports are parsed from the function XML, not from a separate report query, so
                // reports only appear if the DTM lists them there.
                serializer.ParseFdtElement(this.FDTXmlFunctions, xmlReports);
                return xmlReports;
            }
        }
        #endregion Reports

        /// <summary>
        /// Should the identification area of the communication channel not be visible in UI functions.
        /// </summary>
        public bool HideIdentificationAreaOnUiFunctions
        {
            get;
            set;
        }

        #region Parameter

        #region Parameter get/set

        #region FDT1Parameter
        /// <summary>
        /// Gets parameter of a communication channel.
        /// </summary>
        /// <param name="protocolId">Busprotocol of requested communication channel.</param>
        /// <returns>Gibt XML-string der Parameter des zurückgegebenen Kommunikationskanals.</returns>
        string IFDT12xCommChannelProxy.GetFDTXmlParameters(string protocolId)
        {
            return GetChannelParameters(protocolId);
        }

        /// <summary>
        /// Sets parameter of a communication channel.
        /// </summary>
        /// <param name="protocolId">Busprotocol of requested communication channel.</param>
        /// <param name="xmlValue">XML-String of parameter to sent.</param>
        void IFDT12xCommChannelProxy.SetFDTXMLParameters(string protocolId, string xmlValue)
        {
            SetChannelParameters(protocolId, xmlValue);
        }
        #endregion FDT1Parameter
        #endregion Parameter get/set

        #endregion Parameter

        #region Scan

        /// <summary>
        /// Let the communication channel scan for existing DTMs (performs a Fdt 1.2 or an FDT 2.0 scan)
        /// </summary>
        /// <param name="scanRequest">The scan request</param>
        /// <param name="progressCallback">Gets called if new devices are discovered</param>
        /// <param name="finishedCallback">Contains found devices</param>
        /// <param name="doFdt12Scanning">If <c>true</c> an FDT 1.2 scan is performed otherwise scanning is done according FDT 2.x rules</param>
        public void Scan(Fdt.Communication.ScanRequest scanRequest, DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback, bool doFdt12Scanning)
        {
            if (scanRequest == null)
            {
                throw new DTMScanRequestException(this, _fdt1DtmProxy.DTMID, FrameProjectResources.CommChannelProxy023);
            }

            if (finishedCallback == null)
            {
                throw new DTMScanRequestException(this, _fdt1DtmProxy.DTMID, FrameProjectResources.CommChannelProxy024);
            }

            // A scan is refused while the DTM is busy. The busy flag set below is what blocks a
            // second concurrent scan.
            if (_fdt1DtmProxy.IsBusy)
            {
                throw new DTMScanRequestException(this, _fdt1DtmProxy.DTMID, FrameProjectResources.CommChannelProxy022);
            }

            try
            {
                // _cancelPending is reset first, so a cancel requested during an earlier scan
                // cannot abort this one. _scanPending covers the window before the scan manager
                // reports an active scan.
                _cancelPending = false;
                _scanPending = true;
                Fdt1DtmContainer.SetDtmBusyState(true);
                RegisterScanEvents();
                // Going online may take a while. A CancelScan arriving in that time only sets
                // _cancelPending, which is checked right after.
                _fdt1DtmProxy.GoOnline(Fdt.Dtm.ConnectMode.Normal);

                if (_cancelPending)
                {
                    // On an early cancel the busy state is cleared and the scan events are
                    // unregistered.
                    Fdt1DtmContainer.SetDtmBusyState(false);
                    UnregisterScanEvents();
                    return;
                }

                _scanManager.ScanChannel(scanRequest, progressCallback, finishedCallback, doFdt12Scanning);

            }
            catch (Exception exception)
            {
                // On failure the busy state and the scan events are rolled back before the
                // exception is wrapped.
                Fdt1DtmContainer.SetDtmBusyState(false);
                UnregisterScanEvents();
                var infoText = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy013, ChannelId);
                throw RuntimeFrameException.GetCausalException(this, infoText, exception);
            }
            finally
            {
                // The finally block runs on every path, including the early return, so CancelScan
                // no longer treats the scan as pending once Scan has returned.
                _scanPending = false;
            }

        }

        /// <summary>
        /// Let the communication channel scan for existing DTMs (performs a Fdt 1.2 or an FDT 2.0 scan)
        /// </summary>
        /// <param name="scanRequest">The scan request</param>
        /// <param name="progressCallback">Gets called if new devices are discovered</param>
        /// <param name="finishedCallback">Contains found devices</param>
        public void Scan(Fdt.Communication.ScanRequest scanRequest, DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback)
        {
            this.Scan(scanRequest, progressCallback, finishedCallback, false);
        }

        /// <summary>
        /// Cancels an active scan
        /// </summary>
        /// <returns>Returns <c>true</c> if canceling succeeded</returns>
        bool ICommChannelProxy.CancelScan()
        {
            // The rules are: active scan, ask the manager; only pending, record the cancel and
            // report success; neither, throw.
            if (_scanManager.IsScanActive == false)
            {
                if (_scanPending)
                {
                    _cancelPending = true;
                    return true;
                }

                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionScanningIsNotActive);
            }

            try
            {
                var success = _scanManager.CancelScan();
                if (success)
                {
                    // Busy state and events are released only when the manager confirms the
                    // cancel. After a failed cancel the DTM stays busy.
                    _scanManager.Fdt1DtmContainer.SetDtmBusyState(false);
                    UnregisterScanEvents();
                }
                return success;
            }
            catch (Exception exception)
            {
                string infoText = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy021, ChannelId);
                throw RuntimeFrameException.GetCausalException(this, infoText, exception);
            }
        }

        #endregion Scan

        #region Function handling

        #region Functions handling

        /// <summary>
        /// Function to execute the default function.
        /// </summary>
        /// <returns>Returns true if default function started, elsewhere false.</returns>
        public virtual bool ExecuteDefaultFunction()
        {
            return OpenGUI(false);
        }

        /// <summary>
        /// Opens the default function user interface.
        /// </summary>
        /// <param name="modal">Specifies if this new dialog is modal (<c>true</c>) or non-modal (<c>false</c>).</param>
        /// <returns>Zeigt den Start des defaultFunctions auf dem DTM an.</returns>
        public virtual bool OpenGUI(bool modal)
        {
            try
            {
                string functionsXmlString = GetChannelFunctions();
                if (functionsXmlString == null)
                {
                    return false;
                }

                bool fromAppConfig = Settings.GetSetting(@"configuration/appSettings/settings/add[@key = ""DoNotDetectOptionalDefaultFunctionId""]", false);

                if (fromAppConfig)
                {
                    LogEvent(LogEventTypeEnum.info, "No optional default function ID will be detected!");
                }

                // These are the same config switch and phase rule as in DefaultFunctionId, so both
                // paths pick the same default function.
                bool isProcessphase = (Fdt1DtmContainer.DtmState >= DtmStateEnum.dsIdle);

                XmlElement node;
                string defaultFunctionId = XmlFunctions.GetDefaultChannelFunctionId(functionsXmlString, isProcessphase, out node, fromAppConfig);

                if (defaultFunctionId == null)
                {
                    return false;
                }

                Fdt1DtmContainer.StartChannelActiveX(defaultFunctionId, node, FdtChannel, modal, false, string.Empty);
                return true;
            }
            catch (Exception exception)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy007, exception);
            }
        }

        /// <summary>
        /// Öffnet die Benutzer-UI, welche durch die übergebenen ID definiert wird.
        /// </summary>
        /// <param name="applicationId">Die ID der Anwendung die ausgeführt werden soll.</param>
        /// <returns>True falls die Anwendung gefunden wurde, false sonst.</returns>
        public virtual bool OpenGUI(DTMApplicationID applicationId)
        {
            return this.OpenGUI(applicationId, false);
        }

        /// <summary>
        /// Öffnet die Benutzer-UI, welche durch die übergebenen ID definiert wird.
        /// </summary>
        /// <param name="applicationId">Die ID der Anwendung die ausgeführt werden soll.</param>
        /// <param name="modal">Bestimmt ob das neue Dialog-Fenster modal (<c>true</c>) oder nicht-modal (<c>false</c>) geöffnet wird.</param>
        /// <returns>True falls die Anwendung gefunden wurde, false sonst.</returns>
        public virtual bool OpenGUI(DTMApplicationID applicationId, bool modal)
        {
            // The XPath compares against "fdt" followed by the enum's string form, so a
            // DTMApplicationID value named X matches applicationId='fdtX'.
            string strAppId = "fdt" + applicationId;

            try
            {
                string functionsXmlString = GetChannelFunctions();
                if (functionsXmlString == null)
                {
                    return false;
                }

                // find our function node ...
                XmlDocument doc = new XmlDocument();
                XmlNamespaceManager nsmgr = new XmlNamespaceManager(doc.NameTable);
                nsmgr.AddNamespace("ns", "x-schema:DTMChannelFunctionsSchema.xml");
                nsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
                nsmgr.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");
                doc.LoadXml(functionsXmlString);

                // This matches either a StandardFunction with a direct ApplicationId or a Function
                // with a nested ApplicationId list. SelectSingleNode takes the first match in
                // document order.
                string xPath = "ns:FDT//ns:StandardFunction[appId:ApplicationId/@applicationId='" + strAppId + "']"
                                + "|"
                                + "ns:FDT//ns:Function[appId:FDTApplicationIds/appId:ApplicationId/@applicationId='" + strAppId + "']";

                var node = (XmlElement)doc.SelectSingleNode(xPath, nsmgr);
                if (node == null)
                {
                    return false;
                }

                var attr = node.GetAttributeNode("functionId");
                if (attr == null)
                {
                    return false;
                }

                Fdt1DtmContainer.StartChannelActiveX(attr.Value, node, FdtChannel, modal, false, string.Empty);
                return true;
            }
            catch (Exception exception)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy007, exception);
            }
        }

        /// <summary>
        /// Schließt alle geöffneten Benutzeroberflächen
        /// </summary>
        void IProxyBaseFunctions.CloseAllGUIs()
        {
            try
            {
                Fdt1DtmContainer.CloseAllOpenedUserInterfaces(false);
            }
            catch (Exception exception)
            {
                throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy009, exception);
            }
        }

        /// <summary>
        /// Executes the given function.
        /// </summary>
        /// <param name="functionItem">The function to execute</param>
        /// <returns>Guid.Empty as default for non-modal FDT 1.2.x functions.</returns>
        public Guid ExecuteFunction(Fdt.Dtm.Functions.FunctionItem functionItem)
        {
            if (functionItem is Fdt.Dtm.Functions.ExecutableFunction)
            {
                // Functions started from a FunctionItem always open non-modal and without
                // ";noInit". The return value is always Guid.Empty.
                ExecuteFunction(((Fdt.Dtm.Functions.ExecutableFunction)functionItem).FunctionId.ToString(CultureInfo.InvariantCulture), false);
            }
            else
            {
                throw new InvalidOperationException(FrameProjectResources.CommChannelProxy008);
            }

            return Guid.Empty;
        }

        public void ExecuteCommandFunction(Fdt.Dtm.Functions.ExecutableFunction commandFunction, Fdt.FdtList<Fdt.Dtm.Functions.FunctionArgument> functionArguments)
        {
            // The function arguments are not passed on. Only the function id is executed.
            ExecuteFunction(commandFunction.FunctionId.ToString(CultureInfo.InvariantCulture), false);
        }

        /// <summary>
        /// Aufruf einer Funktion, welche der übergebenen ID entspricht
        /// </summary>
        /// <param name="functionId">ID der aufzurufenden Funktion</param>
        /// <param name="modal">Bestimmt ob die neue Benutzeroberfäche modal (<c>true</c>) oder nicht-modal (<c>false</c>) geöffnet werden soll.</param>
        public virtual void ExecuteFunction(string functionId, bool modal)
        {
            if (string.IsNullOrEmpty(functionId))
            {
                if (functionId == null)
                {
                    throw new ArgumentNullException("functionId", RuntimeFrameResources.ArgumentNullExceptionInvalidFunctionId);
                }

                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidFunctionId, "functionId");
            }

            // The suffix ";noInit" is matched case-insensitively. Example: for "42;noInit;abc",
            // pos is 2 and argumentsStart is 2+7+1=10, so the id becomes "42" and the arguments
            // "abc". One character after the suffix is always skipped as a separator.
            int pos = functionId.IndexOf(";noInit", StringComparison.OrdinalIgnoreCase);
            var callNoInit = (pos > -1);
            string arguments = string.Empty;
            if (callNoInit)
            {
                string strTemp = functionId.Substring(0, pos);
                int argumentsStart = pos + ";noInit".Length + 1;
                arguments = argumentsStart < functionId.Length ? functionId.Substring(argumentsStart) : string.Empty;
                functionId = strTemp;
            }

            string logText = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy011, functionId);
            LogEvent(LogEventTypeEnum.info, logText);

            try
            {
                bool isFunction = false;
                bool isApplicationId = false;

                XmlElement node = FunctionXmlString(functionId);
                if (node == null)
                {
                    string infoText = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy010, functionId);
                    throw new RuntimeFrameException(this, infoText);
                }

                // Only Function and StandardFunction can be started. A Document node, or any other
                // name, falls through to the exception below.
                switch (node.Name)
                {
                    case "Function":
                        isFunction = true;
                        break;

                    case "StandardFunction":
                        isApplicationId = true;
                        break;

                    case "Document":
                        break;
                }

                if (!isFunction && !isApplicationId)
                {
                    throw new RuntimeFrameException(this, FrameProjectResources.CommChannelProxy008);
                }

                Fdt1DtmContainer.StartChannelActiveX(functionId, node, FdtChannel, modal, callNoInit, arguments);
            }
            catch (Exception exception)
            {
                string infoText = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy009, functionId);
                throw RuntimeFrameException.GetCausalException(this, infoText, exception);
            }
        }

        #endregion Functions handling

        #endregion Function handling

        #endregion ICommChannelProxy members

        #region Methods - Reports

        /// <summary>
        /// Gets a report from the channel.
        /// </summary>
        /// <param name="reportId">The report identifier.</param>
        /// <param name="directoryPath">The target directory.</param>
        string IProxyBaseFunctions.GetReport(int reportId, Uri directoryPath)
        {
            throw new InvalidOperationException(FrameProjectResources.CommChannelProxy008);
        }

        #endregion Reports

        #region Methods - IDisposable
        public void Dispose()
        {
            // Base disposal runs before the container handlers are removed. The DTM proxy
            // reference is dropped last.
            DisposeInternal();
            UnregisterFromDtmContainerEvents();

            // Ref. to the parent container behind the communication channel
            _fdt1DtmProxy = null;

            // Suppress finalization
            GC.SuppressFinalize(this);
        }

        #endregion Methods - IDisposable

        #region Methods - Private


        /// <summary>
        /// Get all functions from DTM channel (might result in FormatException).
        /// </summary>
        /// <returns>DTM Channel functions in XML format</returns>
        private string GetChannelFunctions()
        {
            var devTypeInfo = Fdt1DtmContainer.DtmDeviceTypeInfo;
            this.LogEvent(LogEventTypeEnum.info, FrameProjectResources.CommChannelProxy005);

            XmlNamespaceManager manager;
            // The operation-phase XML sent to the DTM is validated first, so an invalid request
            // fails before the channel is queried.
            var operationPhaseXml = XmlFunctions.CreateFdtOperationPhaseXml(this.UserInformation.GetValidOperationPhase(devTypeInfo.SupportedFDTVersion));
            Fdt1DtmContainer.ValidateXmlData(operationPhaseXml, out manager);

            var channelActiveX = FdtChannel as IFdtChannelActiveXInformation;
            if (channelActiveX == null)
            {
                var logText = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy019, this.ChannelId);
                LogEvent(LogEventTypeEnum.info, logText);

                return null;
            }

            try
            {
                var logText = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy020, this.ChannelId);
                Fdt1DtmContainer.LogDtmEvent(LogEventTypeEnum.fdtInfo, logText);
                string retVal = channelActiveX.GetChannelFunctions(operationPhaseXml);
                // The DTM's reply is validated before it is returned. Any invalid reply ends up in
                // the catch below and is wrapped as a runtime exception.
                Fdt1DtmContainer.ValidateXmlData(retVal, out manager);
                return retVal;
            }
            catch (Exception exception)
            {
                string infoText = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy026, ChannelId);
                throw RuntimeFrameException.GetCausalException(this, infoText, exception);
            }
        }

        /// <summary>
        /// Gets the XML string that corresponds to the given function.
        /// </summary>
        /// <param name="functionId">The identifier of the function id.</param>
        /// <returns>The XML string that corresponds to the given function</returns>
        private XmlElement FunctionXmlString(string functionId)
        {
            string xmlFunctionString = GetChannelFunctions();
            if (xmlFunctionString == null)
            {
                return null;
            }

            XmlNamespaceManager manager;
            var document = Fdt1DtmContainer.ValidateXmlData(xmlFunctionString, out manager);
            manager.AddNamespace("ns", "x-schema:DTMChannelFunctionsSchema.xml");
            manager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            manager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");

            // StandardFunction is searched first. A Function with the same functionId is found
            // only if no StandardFunction matches.
            string xpathString = "ns:FDT//ns:StandardFunction[@functionId='" + functionId + "']";
            XmlElement retVal = (XmlElement)document.SelectSingleNode(xpathString, manager);
            if (retVal != null)
            {
                return retVal;
            }

            xpathString = "ns:FDT//ns:Function[@functionId='" + functionId + "']";
            retVal = (XmlElement)document.SelectSingleNode(xpathString, manager);

            return retVal;
        }

        #endregion Methods - Private

        #region Fields

        private readonly ScanManager _scanManager;

        private Fdt1DtmProxy _fdt1DtmProxy;

        #region Fields - Scanning

        private bool _scanPending;
        /// <summary>
        /// internal field which indicates wheter canceling pending
        /// </summary>
        private bool _cancelPending;

        #endregion Fields - Scanning
        #endregion Fields
    }
}
