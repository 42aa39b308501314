using System;
using System.Globalization;
using System.IO;
using System.Xml;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using FdtCategories = MelmeNix.Runtime.Utilities.FdtCategories;
using Ralronex.base200;
using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// User does not want to implement the Scan logic by itself.
    /// </summary>
    internal class ScanManagerFdt1 : BaseAspectsFdt1
    {
        #region fields
        // Root element (and its catalog file attribute) of an FDT 1.2.1 scan result that names a device catalog file
        // instead of carrying the merged result.
        private const string FDT121_EMPTY_SCAN_RESULT_ELEMENTNAME = "ScanResultCatalog";
        private const string FDT121_EMPTY_SCAN_RESULT_DTM_CATALOG_FILE_ATTRIBUTNAME = "catalogFile";
        /// <summary>
        /// Raw FDT 1.2.x DTM object taken from the container once at construction; null or lacking
        /// IDtmHardwareIdentification means hardware scans are refused.
        /// </summary>
        private readonly IDtm _dtmFdt121;

        private DTMScanResultHandler _scanResultHandler;
        private DTMScanResultHandler _scanErrorHandler;
        private DTMScanResultHandler _scanHardwareResultHandler;

        /// <summary>
        /// Scan id for the hardware identification request; CancelScanHardware must pass the same
        /// id to CancelAction.
        /// </summary>
        private string _scanIdChannelScan;
        /// <summary>
        /// Scan id for the channel scan; regenerated on every ScanChannel call and reused by
        /// CancelScan.
        /// </summary>
        private string _scanId;

        private ScanRequestFdt1 _scanRequestFdt1;
        private DtmContainerFdt1 _dtmContainerFdt1;
        /// <summary>
        /// Single flag shared by hardware and channel scans, so only one of them can run at a time
        /// on this instance.
        /// </summary>
        private bool _isScanActive;
        private IFdtChannel _ifdtChannel;
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="ScanManagerFdt1"/> class
        /// for the case the DTM is forwarded by the Host
        /// </summary>
        /// <param name="aspects">The aspects.</param>
        /// <param name="dtmContainer">The DTM container.</param>
        /// <param name="ifdtChannel">The ifdt channel.</param>
        protected internal ScanManagerFdt1(IBaseAspects aspects, DtmContainerFdt1 dtmContainer, IFdtChannel ifdtChannel)
            : this(aspects, dtmContainer)
        {
            // parent channel for call of IFdtChannel->Scan method
            SetFdtChannel(ifdtChannel);
            // Runs after the chained constructor, so the container and DTM object are already set
            // when the channel is stored.
            SetScanActive(false);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ScanManagerFdt1"/> class
        /// for the case the DTM does not need or does not support a channel like object.
        /// </summary>
        /// <param name="aspects">The aspects.</param>
        /// <param name="dtmContainer">The DTM container.</param>
        protected internal ScanManagerFdt1(IBaseAspects aspects, DtmContainerFdt1 dtmContainer)
            : base(aspects)
        {
            SetDtmContainerFdt1(dtmContainer);

            _dtmFdt121 = dtmContainer.Fdt12XDtmObject;
        }

        /// <summary>
        /// Gets the DTM container.
        /// </summary>
        /// <value>The DTM container.</value>
        internal DtmContainerFdt1 DtmContainerFdt1
        {
            get
            {
                return _dtmContainerFdt1;
            }
        }

        private void SetDtmContainerFdt1(DtmContainerFdt1 container)
        {
            _dtmContainerFdt1 = container;
        }

        /// <summary>
        /// Gets a value indicating whether this instance is scan active.
        /// </summary>
        /// <value>
        ///   <c>true</c> if this instance is scan active; otherwise, <c>false</c>.
        /// </value>
        internal bool IsScanActive
        {
            get
            {
                return _isScanActive;
            }
        }

        private void SetScanActive(bool scanActive)
        {
            _isScanActive = scanActive;
        }

        private IFdtChannel GetFdtChannel()
        {
            return _ifdtChannel;
        }

        private void SetFdtChannel(IFdtChannel ifdtChannel)
        {
            _ifdtChannel = ifdtChannel;
        }

        /// <summary>
        /// Prepares a log entry for the given DTM with the given DTMID
        /// </summary>
        /// <returns>the id of the dtm</returns>
        private string PrepareLogEntryFdt1()
        {
            // Used while building exceptions, so it must not throw itself; a missing container or
            // data yields an empty id.
            if (DtmContainerFdt1 == null)
            {
                return string.Empty;
            }

            IDtmData data = DtmContainerFdt1.DtmData;
            if (data == null)
            {
                return string.Empty;
            }

            // for log of instance id, also the progressive iteration could be used
            return data.DtmId;
        }

        /// <summary>
        /// (Re)Registers the scan.
        /// </summary>
        internal void RegisterScan()
        {
            // Hooks ScanResponse into the container; it stays registered across Success responses
            // so further scan results still arrive.
            DtmContainerFdt1.ScanResponse = ScanResponse;
        }

        /// <summary>
        /// Unregisters the scan.
        /// </summary>
        internal void UnregisterScan()
        {
            DtmContainerFdt1.ScanResponse = null;
        }

        /// <summary>
        /// Scan Hardware (refer identification and diagnosis).
        /// </summary>
        /// <param name="scanResultHandler">The scan result handler.</param>
        /// <exception cref="System.InvalidOperationException">Hardware already scanning.</exception>
        /// <exception cref="MelmeNix.Runtime.Exceptions.DTMFunctionNotSupportedException">IDtmHardwareIdentification is not supported by DTM.</exception>
        /// <exception cref="MelmeNix.Runtime.Exceptions.DTMScanRequestException">ScanHardwareRequest fails.</exception>
        internal void HardwareScan(DTMScanResultHandler scanResultHandler)
        {
            if (IsScanActive)
            {
                // Checked before any state is touched, so a rejected call leaves the running
                // scan's handlers and ids intact.
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionScanningAlreadyActive);
            }

            IDtmHardwareIdentification diagTempV121 = _dtmFdt121 as IDtmHardwareIdentification;
            if (diagTempV121 == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmContainerFdt1.DtmId, ScanManagerResources.DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
            }

            _scanHardwareResultHandler = scanResultHandler;
            // A fresh id per request lets responses and cancel calls be matched to this request
            // only.
            _scanIdChannelScan = Guid.NewGuid().ToString();
            // Registered before the request is issued, because the DTM may answer from inside
            // ScanHardwareRequest.
            RegisterDtmScanHardwareResponseCallback();
            LogDtmEvent(LogEventTypeEnum.DetailedInfo, ScanManagerResources.LogInfoCallIDtmHardwareIdentificationScanHardwareRequestFunction);
            // Set to true before the call so a response arriving during the call is not rejected;
            // a response during the call clears it again.
            SetScanActive(true);
            bool requestAccepted;
            try
            {
                DtmContainerFdt1.OnDtmProgressOperationStarted();

                // False means the DTM refused the request.
                requestAccepted = diagTempV121.ScanHardwareRequest(_scanIdChannelScan, string.Empty);
            }
            catch (Exception e)
            {
                // Every failure path undoes the progress start, flag, handler and callback in the
                // reverse of how they were set up.
                DtmContainerFdt1.OnDtmProgressOperationStopped();
                SetScanActive(false);
                _scanHardwareResultHandler = null;
                UnregisterDtmScanHardwareResponseCallback();

                throw new DTMScanRequestException(
                    this,
                    PrepareLogEntryFdt1(),
                    ScanManagerResources.DtmScanRequestExceptionIDtmHardwareIdentificationScanHardwareRequestCallFailed,
                    e);
            }

            // A refused request is reported as an exception without an inner cause; the progress
            // operation is not stopped on this path.
            if (!requestAccepted)
            {
                SetScanActive(false);
                _scanHardwareResultHandler = null;
                UnregisterDtmScanHardwareResponseCallback();

                throw new DTMScanRequestException(
                    this,
                    PrepareLogEntryFdt1(),
                    ScanManagerResources.DtmScanRequestExceptionIDtmHardwareIdentificationScanHardwareRequestCallFailed);
            }
        }

        /// <summary>
        /// Cancel a scan hardware call.
        /// </summary>
        /// <returns>if the scan was canceled.</returns>
        /// <exception cref="InvalidOperationException">No hardware scan operation running.</exception>
        internal bool CancelScanHardware()
        {
            if (!IsScanActive)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionHardwareScanningIsNotActive);
            }

            if (_dtmFdt121 == null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionHardwareScanningIsNotActive);
            }

            LogDtmEvent(LogEventTypeEnum.DetailedInfo, ScanManagerResources.LogInfoCallIDtmHardwareIdentificationCancelActionFunction);

            IDtmHardwareIdentification diagTempV121 = _dtmFdt121 as IDtmHardwareIdentification;
            if (diagTempV121 == null)
            {
                throw new DTMFunctionNotSupportedException(this, PrepareLogEntryFdt1(), ScanManagerResources.DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
            }

            bool scanCancelled;
            try
            {
                // Must use the same id that was passed to ScanHardwareRequest.
                scanCancelled = diagTempV121.CancelAction(_scanIdChannelScan);
            }
            catch (Exception ex)
            {
                SetScanActive(false);
                // Cleared before rethrowing so a late response from the DTM reaches no caller.
                _scanHardwareResultHandler = null; // no interested to get the error
                UnregisterDtmScanHardwareResponseCallback();
                throw new DTMException(
                    this,
                    PrepareLogEntryFdt1(),
                    ScanManagerResources.DtmExceptionIDtmHardwareIdentificationCancelActionCallFailed,
                    ex);
            }

            // When the DTM declines to cancel, the scan stays active and the response callback
            // stays registered for the eventual result.
            if (scanCancelled)
            {
                DtmContainerFdt1.OnDtmProgressOperationStopped();
                SetScanActive(false);
                _scanHardwareResultHandler = null;
                UnregisterDtmScanHardwareResponseCallback();
            }

            return scanCancelled;
        }

        /// <summary>
        /// Cancel a scan call.
        /// </summary>
        /// <returns>if the scan was canceled.</returns>
        /// <exception cref="InvalidOperationException">No scan operation running.</exception>
        internal bool CancelScan()
        {
            // Only IsScanActive is checked, so this call is also accepted while a hardware scan is
            // running.
            if (!IsScanActive)
            {
                throw new InvalidOperationException(ScanManagerResources.InvalidOperationExceptionNoScanOperationRunning);
            }

            LogDtmEvent(LogEventTypeEnum.DetailedInfo, ScanManagerResources.LogInfoCallIFdtChannelScanCancelActionFunction);

            IFdtChannelScan diagTempV121 = GetFdtChannel() as IFdtChannelScan;
            if (diagTempV121 == null)
            {
                throw new DTMFunctionNotSupportedException(this, PrepareLogEntryFdt1(), ScanManagerResources.DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
            }

            bool scanCancelled;
            try
            {
                scanCancelled = diagTempV121.CancelAction(_scanId);
            }
            catch (Exception ex)
            {
                _scanErrorHandler = null;
                _scanResultHandler = null;
                UnregisterScan();
                SetScanActive(false);

                throw new DTMException(
                    this,
                    PrepareLogEntryFdt1(),
                    ScanManagerResources.DtmExceptionIFdtChannelScanCancelActionCallFailed,
                    ex);
            }

            // A declined cancel keeps the handlers and registration, so the running scan can still
            // deliver its result.
            if (scanCancelled)
            {
                _scanErrorHandler = null;
                _scanResultHandler = null;
                UnregisterScan();
                SetScanActive(false);
            }
            return scanCancelled;
        }

        /// <summary>
        /// Scans the channel/gateway.
        /// </summary>
        /// <param name="scanRequest">The scan request.</param>
        /// <param name="scanResultHandler">The scan result handler.</param>
        /// <param name="scanErrorHandler">The scan error handler.</param>
        /// <param name="usePreMergeXml">if set to <c>true</c> [use pre merge XML].</param>
        /// <exception cref="System.InvalidOperationException">Channel is already scanning.</exception>
        /// <exception cref="MelmeNix.Runtime.Exceptions.DTMScanRequestException">Scan fails.</exception>
        internal void ScanChannel(ScanRequestFdt1 scanRequest, DTMScanResultHandler scanResultHandler, DTMScanResultHandler scanErrorHandler, bool usePreMergeXml)
        {
            if (IsScanActive)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionScanningAlreadyActive);
            }

            // Kept for the response path, which falls back to its ProtocolId when the result XML
            // carries none.
            _scanRequestFdt1 = scanRequest;
            _scanResultHandler = scanResultHandler;
            _scanErrorHandler = scanErrorHandler;
            _scanId = Guid.NewGuid().ToString();

            // With pre-merge requested, the sub-topology request is always used, even if the
            // channel supports IFdtChannelScan.
            if (usePreMergeXml == false)
            {
                IFdtChannelScan ifdtTempV121 = GetFdtChannel() as IFdtChannelScan;
                if (ifdtTempV121 != null) //IFdtChannelScan supported
                {
                    IssueScanRequestFdt11Scan(scanRequest);
                }
                else
                {
                    IssueScanRequestFdt12();
                }
            }
            else
            {
                IssueScanRequestFdt12();
            }
        }

        /// <summary>
        /// Gets the value of the given attribute of the first element below the root.
        /// </summary>
        /// <param name="xmlHeader">The xml header.</param>
        /// <param name="xpathToValue">The name of the attribute.</param>
        /// <returns>the attribute value, or an empty string.</returns>
        private static string GetValueFromXmlHeader(string xmlHeader, string xpathToValue)
        {
            XmlDocument rdocument = new XmlDocument();
            // Throws XmlException on malformed input; callers rely on their own try blocks to turn
            // that into runtime exceptions.
            rdocument.LoadXml(xmlHeader);

            if (rdocument.DocumentElement == null)
            {
                return string.Empty;
            }

            // Only the first non-comment child of the root is examined; later siblings are never
            // searched.
            XmlNode element = rdocument.DocumentElement.FirstChild;

            // first node might be the declaration or the comments
            for (; element is XmlComment; element = element.NextSibling)
            {
            }

            if (element == null)
            {
                return string.Empty;
            }

            XmlAttributeCollection xac = element.Attributes;

            if (xac == null)
            {
                return string.Empty;
            }

            foreach (XmlAttribute xmlAttr in xac)
            {
                // Compares local names with ordinal, case-sensitive equality, so any namespace
                // prefix is ignored.
                if (xmlAttr.LocalName.Equals(xpathToValue))
                {
                    return xmlAttr.Value;
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Gets the value of the ProtocolId attribute.
        /// </summary>
        /// <param name="xmlHeader">The xml header.</param>
        /// <returns>the ProtocolId as string value</returns>
        private static string GetProtocolIdFromXmlHeader(string xmlHeader)
        {
            // Attributes are matched by their local name, so the bus category is named without
            // its "fdt:" prefix.
            return GetValueFromXmlHeader(xmlHeader, "busCategory");
        }

        /// <summary>
        /// Indicates, if a pre merge XML has been requested.
        /// </summary>
        /// <param name="result_xml">The result_XML.</param>
        /// <returns>true, if the HOST has requested a pre merge.</returns>
        private static bool DetectUsePreMergeXml(string result_xml)
        {
            XmlDocument rdocument = new XmlDocument();
            rdocument.LoadXml(result_xml);
            XmlElement rootElement = rdocument.DocumentElement;
            // An empty-scan-result root element means the DTM sent a result that still has to be
            // merged by the host.
            return (rootElement != null && rootElement.LocalName.Equals(FDT121_EMPTY_SCAN_RESULT_ELEMENTNAME));
        }

        private static string CreateScanRequestFdt121(ScanRequestFdt1 scanRequestFdt1)
        {
            StringWriter writer = new StringWriter(CultureInfo.InvariantCulture);
            var textWriter = new XmlTextWriter(writer)
            {
                Formatting = Formatting.Indented
            };
            // Written raw because the DOCTYPE is emitted before the root element and bypasses the
            // writer's state checks.
            textWriter.WriteRaw("<!DOCTYPE FDT_Scan_Request>");
            textWriter.WriteStartElement(FdtUtilities.Fdt12_ScanRequest);
            textWriter.WriteAttributeString(FdtUtilities.Fdt12_Version, null, null, FdtUtilities.Fdt13_Version);
            textWriter.WriteAttributeString(FdtUtilities.Fdt12_Version, FdtUtilities.Fdt12_Schema, null, FdtUtilities.Fdt12_SchemaValue121);

            // Without ranges a mode attribute (refresh or create) is written; with ranges only the
            // protocol id and the ranges are written.
            if (scanRequestFdt1.Ranges == null || scanRequestFdt1.Ranges.Count == 0)
            {
                textWriter.WriteStartElement(FdtUtilities.Fdt12_ProtocolScanInfo);
                if (scanRequestFdt1.ScanMode == global::Fdt.Communication.ScanMode.Refresh)
                {
                    textWriter.WriteAttributeString(FdtUtilities.Fdt12_ProtocolScanInfoMode, FdtUtilities.Fdt12_ProtocolScanInfoMode_Refresh);
                }
                else
                {
                    textWriter.WriteAttributeString(FdtUtilities.Fdt12_ProtocolScanInfoMode, FdtUtilities.Fdt12_ProtocolScanInfoMode_Create);
                }
                textWriter.WriteAttributeString(FdtUtilities.Fdt12_ProtocolId, scanRequestFdt1.ProtocolId.ToString(FdtUtilities.GuidFormatPattern));
                textWriter.WriteEndElement();
            }
            else
            {
                textWriter.WriteStartElement(FdtUtilities.Fdt12_ProtocolScanInfo);
                textWriter.WriteAttributeString(FdtUtilities.Fdt12_ProtocolId, scanRequestFdt1.ProtocolId.ToString(FdtUtilities.GuidFormatPattern));
                // Each range becomes one child element with its begin and end written verbatim as
                // min and max attributes.
                foreach (BusAddressRangesFdt1 bar in scanRequestFdt1.Ranges)
                {
                    textWriter.WriteStartElement(FdtUtilities.Fdt12_BusAddressRanges);
                    textWriter.WriteAttributeString(FdtUtilities.Fdt12_BusAddressMin, bar.BusAddressBegin);
                    textWriter.WriteAttributeString(FdtUtilities.Fdt12_BusAddressMax, bar.BusAddressEnd);
                    textWriter.WriteEndElement();
                }

                textWriter.WriteEndElement();
            }

            textWriter.WriteEndElement();
            textWriter.Close();
            return writer.ToString();
        }

        /// <summary>
        /// (Re)Registers the IDtmScanEventsForFdt.ScanHardwareResponse callback of the DTM's HOST.
        /// </summary>
        private void RegisterDtmScanHardwareResponseCallback()
        {
            DtmContainerFdt1.ScanHardwareResponse = ScanHardwareResponse;
        }

        /// <summary>
        /// Unregisters the scan hardware.
        /// </summary>
        private void UnregisterDtmScanHardwareResponseCallback()
        {
            DtmContainerFdt1.ScanHardwareResponse = null;
        }

        private string TransformDtmIdentificationInfoAccordingFdt121(string identInfo)
        {
            var transformer = new DtmIdentTransformer(this);

            // A protocol id in the identification XML takes precedence over the one from the scan
            // request.
            string protocolId = GetProtocolIdFromXmlHeader(identInfo);
            if (string.IsNullOrEmpty(protocolId) && _scanRequestFdt1 != null)
            {
                // Only a channel scan has a request; a hardware scan asks for no protocol, so its
                // answer must name one.
                protocolId = _scanRequestFdt1.ProtocolId.ToString(FdtUtilities.GuidFormatPattern);
            }

            string rootDir = Settings.FdtXmlSchemaPath;

            return transformer.TransformAccordingFdt121(identInfo, protocolId, rootDir);
        }

        private string TransformScanResultAccordingFdt12(string scanResult)
        {
            string devCatalogName = string.Empty;

            Guid protocolId = _scanRequestFdt1.ProtocolId;

            // Known protocols map to a fixed super device catalog; other protocols must name their
            // catalog in the result XML.
            if (protocolId == FdtCategories.Hart)
            {
                devCatalogName = FdtRegistry.SuperDeviceCatalogHart;
            }
            else if (FdtCategories.IsFfHx(protocolId))
            {
                devCatalogName = FdtRegistry.SuperDeviceCatalogFF;
            }
            else if (FdtCategories.IsProfibusDpvx(protocolId))
            {
                devCatalogName = FdtRegistry.SuperDeviceCatalogProfibus;
            }
            else
            {
                // read device catalog out of current scan result
                XmlDocument scanResultDocument = new XmlDocument();
                scanResultDocument.LoadXml(scanResult);
                XmlAttribute attr = null;

                // is this a Prae merge XML
                XmlElement rootElement = scanResultDocument.DocumentElement;
                if (rootElement != null && rootElement.LocalName.Equals(FDT121_EMPTY_SCAN_RESULT_ELEMENTNAME))
                {
                    // The host did not want a pre merge result xml 
                    attr = rootElement.Attributes[FDT121_EMPTY_SCAN_RESULT_DTM_CATALOG_FILE_ATTRIBUTNAME];
                }

                if (attr != null)
                {
                    devCatalogName = attr.Value;
                }

                if (!string.IsNullOrEmpty(devCatalogName))
                {
                    string rootDir = Settings.FdtXmlSchemaPath;
                    if (!string.IsNullOrEmpty(rootDir))
                    {
                        // A relative catalog name is resolved against the schema path; a rooted
                        // name is left unchanged by Path.Combine.
                        devCatalogName = Path.Combine(rootDir, devCatalogName);
                    }

                    // return void string if devCatalogName file is not available
                    if (!File.Exists(devCatalogName))
                    {
                        devCatalogName = string.Empty;
                    }
                }

                // Missing attribute, empty value or file not on disk all end here with the same
                // exception.
                if (string.IsNullOrEmpty(devCatalogName))
                {
                    string unknownManufactrer = string.Format(CultureInfo.InvariantCulture, ScanManagerResources.RuntimeFrameExceptionCannotTransformFdt12ScanResult, protocolId);
                    throw new RuntimeFrameException(this, unknownManufactrer);
                }
            }

            // transform to attribute value matches Fdt1.2 value
            var trans = new DtmIdentTransformer(this);
            return trans.TransformAccordingFdt12(scanResult, devCatalogName);
        }

        private ScanResultStates ReadScanResultStateFromXml(string result_xml)
        {
            string value = GetValueFromXmlHeader(result_xml, FdtUtilities.Fdt12_ResultState);
            // Any value other than the three known states, including a missing attribute, is
            // treated as an invalid response.
            switch (value)
            {
                case FdtUtilities.Fdt12_ResultState_Success:
                    return ScanResultStates.Success;
                case FdtUtilities.Fdt12_ResultState_Warning:
                    return ScanResultStates.Warning;
                case FdtUtilities.Fdt12_ResultState_Canceled:
                    return ScanResultStates.Canceled;
            }

            throw new RuntimeFrameException(this, ScanManagerResources.RuntimeFrameExceptionScanResponseInvalid);
        }

        private ScanResult BuildScanResult(string scanResultXml, bool usePreMergeXml, string identificationXml)
        {
            try
            {
                ScanResultStates resultState = ReadScanResultStateFromXml(scanResultXml);
                string protocolId = GetProtocolIdFromXmlHeader(scanResultXml);
                if (string.IsNullOrEmpty(protocolId))
                {
                    // A hardware scan has no request; its protocol is the one its answer names.
                    protocolId = _scanRequestFdt1 != null ? _scanRequestFdt1.ProtocolId.ToString(FdtUtilities.GuidFormatPattern) : GetProtocolIdFromXmlHeader(identificationXml);
                }

                // A canceled scan carries no device information, only the raw identification XML.
                string devInfoOrMergeResult = (resultState == ScanResultStates.Canceled) ? null : scanResultXml;
                return new ScanResultFdt1(protocolId, resultState, devInfoOrMergeResult, identificationXml, usePreMergeXml);
            }
            catch (Exception e)
            {
                string msg = ScanManagerResources.RuntimeFrameExceptionScanresultCanNotBeAssembled + Environment.NewLine +
                             "Reason:" + e.Message + Environment.NewLine;
                // All failures, including XML parse errors, are wrapped so callers receive one
                // exception type.
                throw RuntimeFrameException.GetCausalException(this, msg, e);
            }
        }

        private void ScanHardwareResponse(object sender, string dtmSerialNumber, string results_xml)
        {
            // Cleared first so the handler invoked below may start a new scan.
            SetScanActive(false);
            DtmContainerFdt1.OnDtmProgressOperationStopped();

            string devInfo = TransformDtmIdentificationInfoAccordingFdt121(results_xml);

            // Unregistered after the transformation; if that throws, the callback stays registered
            // and the handler is never called.
            UnregisterDtmScanHardwareResponseCallback();

            ScanResult scanResult = BuildScanResult(devInfo, false, results_xml);
            if (scanResult == null)
            {
                LogEvent(LogEventTypeEnum.DetailedError, ScanManagerResources.LogErrorIDtmScanEventsOnScanHardwareResponseCallContainsNoData);
            }

            if (_scanHardwareResultHandler != null)
            {
                _scanHardwareResultHandler(this, DtmContainerFdt1.DtmId, scanResult);
            }
            // Busy state is cleared even when no handler was registered to receive the result.
            DtmContainerFdt1.SetDtmBusyState(false);
        }

        private void ScanResponse(object sender, string dtmSerialNumber, string result_xml)
        {
            try
            {
                bool usePreMergeXml = DetectUsePreMergeXml(result_xml);

                // Pre-merge results are transformed against a device catalog; other results are
                // treated as identification info.
                string scanResult = (usePreMergeXml) ? TransformScanResultAccordingFdt12(result_xml) : TransformDtmIdentificationInfoAccordingFdt121(result_xml);
                ScanResult scanResultResult = BuildScanResult(scanResult, usePreMergeXml, result_xml);

                if (scanResultResult == null)
                {
                    UnregisterScan();
                    LogEvent(LogEventTypeEnum.DetailedError, ScanManagerResources.LogErrorIDtmScanEventsScanResponseCallContainsNoData);
                    if (_scanErrorHandler != null)
                    {
                        _scanErrorHandler(this, DtmContainerFdt1.DtmId, null);
                    }

                    return;
                }

                switch (scanResultResult.ResultState)
                {
                    case ScanResultStates.Success:
                    {
                        // result handler might request a further scan span
                        if (_scanResultHandler != null)
                        {
                            _scanResultHandler(this, DtmContainerFdt1.DtmId, scanResultResult);
                        }
                    }
                    break;
                    case ScanResultStates.Warning:
                    case ScanResultStates.Canceled:
                    {
                        // In case of WarningCommunicationInterupted the Host reads only the result values 
                        // but does not printout it. Therefore we will do it. 
                        UnregisterScan();

                        if (_scanErrorHandler != null)
                        {
                            _scanErrorHandler(this, DtmContainerFdt1.DtmId, scanResultResult);
                        }

                        SetScanActive(false);
                        DtmContainerFdt1.SetDtmBusyState(false);
                    }
                    break;
                }
            }
            catch (Exception e)
            {
                // The error handler is told before cleanup and the exception is rethrown to the
                // DTM's caller as well.
                if (_scanErrorHandler != null)
                {
                    _scanErrorHandler(this, DtmContainerFdt1.DtmId, null);
                }

                UnregisterScan();
                SetScanActive(false);
                DtmContainerFdt1.SetDtmBusyState(false);
                string msg = ScanManagerResources.RuntimeFrameExceptionScanResponseInvalid + Environment.NewLine +
                             "Reason:" + e.Message + Environment.NewLine;
                throw RuntimeFrameException.GetCausalException(this, msg, e);
            }
        }

        /// <summary>
        /// Issues the first scan request to the DTM.
        /// </summary>
        private void IssueScanRequestFdt12()
        {
            IFdtChannelSubTopology subTopologyV121 = GetFdtChannel() as IFdtChannelSubTopology;
            if (subTopologyV121 == null)
            {
                string nMsg = RuntimeFrameResources.DTMFunctionNotSupportedExceptionIFdtChannelSubTopologyNotImplemented;
                throw new DTMFunctionNotSupportedException(this, PrepareLogEntryFdt1(), nMsg);
            }

            // Active and registered before the request, because the DTM may answer synchronously
            // from inside ScanRequest.
            SetScanActive(true);
            RegisterScan();

            string msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelSubTopologyScanRequestCallPerforming, _scanId);
            LogDtmEvent(LogEventTypeEnum.DetailedInfo, msg);

            bool result;
            try
            {
                result = subTopologyV121.ScanRequest(_scanId);
            }
            catch
            {
                SetScanActive(false);
                UnregisterScan();
                string ecp = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelSubTopologyScanRequestCallThrewException, _scanId);
                // The original exception is dropped; only the scan id appears in the message.
                throw new DTMScanRequestException(this, DtmContainerFdt1.DtmId, ecp);
            }

            if (!result)
            {
                SetScanActive(false);
                UnregisterScan();
                string ecm = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelSubTopologyScanRequestCallRefused, _scanId);
                throw new DTMScanRequestException(this, DtmContainerFdt1.DtmId, ecm);
            }
        }

        /// <summary>
        /// Issues a ScanRequest that includes the requested ranges.
        /// </summary>
        /// <param name="scanRequest">The scan request.</param>
        private void IssueScanRequestFdt11Scan(ScanRequestFdt1 scanRequest)
        {
            SetScanActive(true);
            RegisterScan();

            string msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelScanScanRequestCallPerforming, _scanId);
            LogDtmEvent(LogEventTypeEnum.DetailedInfo, msg);

            bool result;
            try
            {
                string scanRequestXml = CreateScanRequestFdt121(scanRequest);
                // The cast is unchecked here because ScanChannel only calls this after verifying
                // IFdtChannelScan is supported.
                result = ((IFdtChannelScan)GetFdtChannel()).ScanRequest(_scanId, scanRequestXml);
            }
            catch (Exception e)
            {
                SetScanActive(false);
                UnregisterScan();
                string emsg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelScanScanRequestCallThrewException, _scanId);
                LogDtmEvent(LogEventTypeEnum.Error, emsg);
                throw new DTMScanRequestException(this, DtmContainerFdt1.DtmId, emsg, e);
            }

            if (!result)
            {
                SetScanActive(false);
                UnregisterScan();
                string emsg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelScanScanRequestCallRefused, _scanId);
                throw new DTMScanRequestException(this, DtmContainerFdt1.DtmId, emsg);
            }
        }

        /// <summary>
        /// Logs an event through the DTM container.
        /// </summary>
        /// <param name="eventType">The event type.</param>
        /// <param name="message">The message.</param>
        /// <param name="args">The message arguments.</param>
        private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] args)
        {
            DtmContainerFdt1.LogDtmEvent(eventType, message, args);
        }
    }
}
