namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    using System;
    using System.Globalization;
    using System.IO;
    using System.Windows.Forms;
    using System.Xml;
    using FdtXmlTransformer;
    using Ralronex.Fdt100;
    using MelmeNix.Exceptions;
    using MelmeNix.Runtime.Data;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Resources;
    using ScanRequest = Fdt.Communication.ScanRequest;

    /// <summary>
    /// Some helper methods for communicating with individual DTMs.
    /// DTMs may be considered as servers, providing service operations.
    /// Those operations are called 'client-side'.
    /// </summary>
    internal class ScanManager : BaseAspects
    {
        /// <summary>
        /// Taken from the container once at construction; the hardware scan and its cancel go
        /// through this reference.
        /// </summary>
        private readonly IDtm _dtm;

        /// <summary>
        /// Called for every provisional response; cleared on cancel.
        /// </summary>
        private DTMScanResultHandler _dtmScanProgressCallback;

        /// <summary>
        /// Called once per channel scan, with the result for final or error responses and with null
        /// when a response cannot be evaluated.
        /// </summary>
        private DTMScanResultHandler _dtmScanFinishedCallback;

        private DTMScanResultHandler _hardwareScanFinishedCallback;

        /// <summary>
        /// Fresh GUID per hardware scan; the same id is passed to CancelAction so the DTM knows
        /// which request to stop.
        /// </summary>
        private string _hardwareScanInvokeId;

        /// <summary>
        /// Fresh GUID per channel scan, passed both to the scan request and to CancelAction.
        /// </summary>
        private string _scanInvokeId;

        /// <summary>
        /// Kept for response handling: its protocol id is the fallback bus category and selects the
        /// FDT 1.2 stylesheet.
        /// </summary>
        private ScanRequest _scanRequest;

        /// <summary>
        /// Initializes a new instance of the <see cref="ScanManager"/> class.
        /// </summary>
        /// <param name="baseAspects">
        /// The exception aspects instance to initialize.
        /// </param>
        /// <param name="fdt1DtmContainer">I1-FDT specific DTM container of the DTM to initialize instance with.</param>
        /// <param name="channel">The channel attribute to initialize instance with.</param>
        protected internal ScanManager(BaseAspects baseAspects, Fdt1DtmContainer fdt1DtmContainer, IFdtChannel channel)
                        : this(baseAspects, fdt1DtmContainer)
        {
            this.FdtChannel = channel;
            this.IsScanActive = false;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ScanManager"/> class.
        /// </summary>
        /// <param name="baseAspects">
        /// The exception aspects instance to initialize.
        /// </param>
        /// <param name="fdt1DtmContainer">I1-FDT specific DTM container of the DTM to initialize instance with.</param>
        protected internal ScanManager(BaseAspects baseAspects, Fdt1DtmContainer fdt1DtmContainer)
            : base(baseAspects)
        {
            this.Fdt1DtmContainer = fdt1DtmContainer;
            // The channel constructor chains here, so both constructors read the DTM object from
            // the container.
            this._dtm = fdt1DtmContainer.Fdt12XDtmObject;
        }

        /// <summary>
        /// Get and set I1-FDT specific DTM container of the DTM
        /// </summary>
        internal Fdt1DtmContainer Fdt1DtmContainer { get; private set; }

        /// <summary>
        /// Gets a value indicating whether scanning is active.
        /// </summary>
        internal bool IsScanActive { get; private set; }

        private IFdtChannel FdtChannel { get; set; }

        private string DtmId
        {
            get
            {
                // Yields an empty id rather than throwing, because it is evaluated while building
                // exceptions and log entries.
                if (this.Fdt1DtmContainer == null)
                {
                    return string.Empty;
                }

                IDtmData dtmData = this.Fdt1DtmContainer.DtmData;
                return dtmData == null ? string.Empty : dtmData.DtmId;
            }
        }

        #region Interface methods

        /// <summary>
        /// Register a DTM for receiving Scan responses.
        /// </summary>
        internal void RegisterScan()
        {
            // Plain assignment, so this replaces any handler registered before on the container.
            this.Fdt1DtmContainer.ScanResponse = this.ScanEvent;
        }

        /// <summary>
        /// Un-registers a DTM for receiving Scan responses.
        /// </summary>
        internal void UnregisterScan()
        {
            this.Fdt1DtmContainer.ScanResponse = null;
        }

        /// <summary>
        /// Scans the hardware of the DTM.
        /// </summary>
        /// <param name="callback">A callback, which is called if scanning is finished.</param>
        internal void HardwareScan(DTMScanResultHandler callback)
        {
            // One scan at a time per manager; hardware and channel scans share this flag.
            if (this.IsScanActive)
            {
                throw new InvalidOperationException(
                    RuntimeFrameResources.InvalidOperationExceptionScanningAlreadyActive);
            }

            // Checked before any state changes, so an unsupported DTM leaves nothing registered.
            var identification = this._dtm as IDtmHardwareIdentification;
            if (identification == null)
            {
                throw new DTMFunctionNotSupportedException(this, this.Fdt1DtmContainer.DtmId,
                    ScanManagerResources.DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
            }

            this._hardwareScanFinishedCallback = callback;
            this._hardwareScanInvokeId = Guid.NewGuid().ToString();

            // The handler is registered before the request so that a response delivered during or
            // right after the call still reaches ScanHardwareEvent.
            this.RegisterHardwareScan();

            this.LogDtmEvent(LogEventTypeEnum.info,
                ScanManagerResources.LogInfoCallIDtmHardwareIdentificationScanHardwareRequestFunction);
            // Set before the call; each failure path below resets it together with the callback
            // and registration.
            this.IsScanActive = true;

            bool success;
            try
            {
                this.Fdt1DtmContainer.OnDtmProgressOperationStarted();
                success = identification.ScanHardwareRequest(
                    this._hardwareScanInvokeId,
                    string.Empty);
            }
            catch (Exception e)
            {
                // Progress was started just above, so it is stopped again before rethrowing.
                this.Fdt1DtmContainer.OnDtmProgressOperationStopped();

                this.IsScanActive = false;
                this._hardwareScanFinishedCallback = null;
                this.UnregisterHardwareScan();

                throw new DTMScanRequestException(this, this.DtmId,
                    ScanManagerResources.DtmScanRequestExceptionIDtmHardwareIdentificationScanHardwareRequestCallFailed,
                        e);
            }

            // A false return means the DTM did not take the request.
            if (!success)
            {
                this.Fdt1DtmContainer.OnDtmProgressOperationStopped();

                this.IsScanActive = false;
                this._hardwareScanFinishedCallback = null;
                this.UnregisterHardwareScan();

                throw new DTMScanRequestException(this, this.DtmId,
                    ScanManagerResources.DtmScanRequestExceptionIDtmHardwareIdentificationScanHardwareRequestCallFailed);
            }
        }

        /// <summary>
        /// Calls the IDtmHardwareIdentification.CancelAction - Method.
        /// </summary>
        /// <returns>Returns true if cancel was supported otherwise false</returns>
        internal bool CancelScanHardware()
        {
            // A cancel is only accepted while a scan is marked active.
            if (!this.IsScanActive)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionHardwareScanningIsNotActive);
            }

            if (this._dtm == null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionHardwareScanningIsNotActive);
            }

            this.LogDtmEvent(LogEventTypeEnum.info, ScanManagerResources.LogInfoCallIDtmHardwareIdentificationCancelActionFunction);

            var identification = this._dtm as IDtmHardwareIdentification;
            if (identification == null)
            {
                throw new DTMFunctionNotSupportedException(this, this.DtmId,
                    ScanManagerResources.DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
            }

            bool success;
            try
            {
                // Uses the id of the running hardware scan so the DTM can match the cancel to it.
                success = identification.CancelAction(this._hardwareScanInvokeId);
            }
            catch (Exception e)
            {
                this.IsScanActive = false;
                this._hardwareScanFinishedCallback = null;
                this.UnregisterHardwareScan();

                throw new DTMException(
                    this,
                    this.DtmId,
                    ScanManagerResources.DtmExceptionIDtmHardwareIdentificationCancelActionCallFailed,
                    e);
            }

            // Only an accepted cancel ends the scan here; on false the scan stays active and
            // registered, so its later response still completes it.
            if (success)
            {
                this.Fdt1DtmContainer.OnDtmProgressOperationStopped();

                this.IsScanActive = false;
                this._hardwareScanFinishedCallback = null;
                this.UnregisterHardwareScan();
            }

            return success;
        }

        /// <summary>
        /// Calls the IFdtChannelScan.CancelAction-Method.
        /// </summary>
        /// <returns> Returns true if cancel was supported otherwise false </returns>
        internal bool CancelScan()
        {
            if (!this.IsScanActive)
            {
                throw new InvalidOperationException(ScanManagerResources.InvalidOperationExceptionNoScanOperationRunning);
            }

            this.LogDtmEvent(LogEventTypeEnum.info, ScanManagerResources.LogInfoCallIFdtChannelScanCancelActionFunction);

            // Cancel needs IFdtChannelScan even when the scan itself ran over
            // IFdtChannelSubTopology.
            var identification = this.FdtChannel as IFdtChannelScan;
            if (identification == null)
            {
                throw new DTMFunctionNotSupportedException(this, this.DtmId,
                    ScanManagerResources.DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
            }

            bool success;
            try
            {
                success = identification.CancelAction(this._scanInvokeId);
            }
            catch (Exception e)
            {
                // On an exception the scan is abandoned locally although the DTM may still be
                // running it.
                this._dtmScanFinishedCallback = null;
                this._dtmScanProgressCallback = null;
                this.UnregisterScan();
                this.IsScanActive = false;

                throw new DTMException(
                    this,
                    this.DtmId,
                    ScanManagerResources.DtmExceptionIFdtChannelScanCancelActionCallFailed,
                    e);
            }

            // On false nothing is cleared, so the running scan can still deliver its responses.
            if (success)
            {
                this._dtmScanFinishedCallback = null;
                this._dtmScanProgressCallback = null;
                this.UnregisterScan();
                this.IsScanActive = false;
            }

            return success;
        }

        /// <summary>
        /// Scans the channel associated with the DTM for devices using the version of the FDT interface of the DTM
        ///  unless the parameter is switched.
        /// </summary>
        /// <param name="request">The Xml file, describing the request.</param>
        /// <param name="progressCallback">A callback, which is called for progress updates.</param>
        /// <param name="finishedCallback">A callback, which is called if scanning is finished.</param>
        /// <param name="doFdt12Scanning">
        /// If true FDT 1.2 scanning is used. If false the version of the FDT interface of the DTM is used.
        /// </param>
        internal void ScanChannel(ScanRequest request, DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback, bool doFdt12Scanning)
        {
            // The check comes before any field is overwritten, so the running scan keeps its
            // callbacks and invoke id.
            if (this.IsScanActive)
            {
                throw new InvalidOperationException(
                    RuntimeFrameResources.InvalidOperationExceptionScanningAlreadyActive);
            }

            // The request and callbacks are stored before dispatch because responses may arrive as
            // soon as the DTM accepts the request.
            this._scanRequest = request;
            this._dtmScanProgressCallback = progressCallback;
            this._dtmScanFinishedCallback = finishedCallback;
            this._scanInvokeId = Guid.NewGuid().ToString();

            // FDT 1.2.1 only when not forced to 1.2 and the channel implements IFdtChannelScan;
            // every other case uses FDT 1.2 and then needs IFdtChannelSubTopology.
            if (!doFdt12Scanning && this.FdtChannel is IFdtChannelScan)
            {
                this.ScanChannelAccordingFdt121(request);
            }
            else
            {
                this.ScanChannelAccordingFdt12();
            }
        }

        #endregion

        #region Scan result evaluation

        /// <summary>
        /// Gets the value of a scan identification attribute from the scan response.
        /// </summary>
        /// <param name="name">Name of the attribute to get its value.</param>
        /// <param name="xmlResult">The result string to search the attribute in</param>
        /// <returns>Returns the attribute value as string</returns>
        private static string GetScanIdentificationAttribute(string name, string xmlResult)
        {
            XmlDocument xmlScanResult = new XmlDocument();
            // LoadXml throws XmlException for empty or malformed text; callers wrap that
            // exception.
            xmlScanResult.LoadXml(xmlResult);

            if (xmlScanResult.DocumentElement == null)
            {
                return string.Empty;
            }

            // ignore comments
            XmlNode first = xmlScanResult.DocumentElement.FirstChild;
            // Only the first non-comment child of the root is examined; with default whitespace
            // handling that is the first element.
            while (first is XmlComment)
            {
                first = first.NextSibling;
            }

            if (first == null)
            {
                return string.Empty;
            }

            // A text or other non-element first child has no attributes and yields an empty
            // string.
            XmlAttributeCollection attributes = first.Attributes;
            if (attributes == null)
            {
                return string.Empty;
            }

            foreach (XmlAttribute attribute in attributes)
            {
                // Matches the local name only, so "fdt:busCategory" is found by "busCategory"; the
                // comparison is ordinal and case-sensitive.
                if (attribute.LocalName.Equals(name))
                {
                    return attribute.Value;
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Gets the protocol id.
        /// </summary>
        /// <param name="xmlResult">The result string to search the id in.</param>
        /// <returns>Returns the protocol id as string</returns>
        private static string GetProtocollId(string xmlResult)
        {
            // An empty result means the response carries no bus category; callers then fall back
            // to the request.
            return GetScanIdentificationAttribute("busCategory", xmlResult);
        }

        /// <summary>
        /// Checks if the passed string contains FDT 1.2 Xml.
        /// </summary>
        /// <param name="xmlToCheck">The string to check</param>
        /// <returns>Returns true if the string contains FDT 1.2 Xml, otherwise false</returns>
        private static bool IsFdt12(string xmlToCheck)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlToCheck);
            XmlElement element = doc.DocumentElement;

            // A root named TopologyScan marks the FDT 1.2 format; any other root is handled as FDT
            // 1.2.1.
            return element != null && element.LocalName.Equals("TopologyScan");
        }

        /// <summary>
        /// Creates an Xml string based on the passed ScanRequest.
        /// </summary>
        /// <param name="request">The ScanRequest to convert.</param>
        /// <returns>Returns an xml string, which is based on the passed data.</returns>
        private static string CreateXml(ScanRequest request)
        {
            StringWriter s = new StringWriter(CultureInfo.InvariantCulture);
            XmlTextWriter xml = new XmlTextWriter(s) { Formatting = Formatting.Indented };
            // Writing the declaration raw keeps out the encoding="utf-16" that WriteStartDocument
            // would take from the StringWriter.
            xml.WriteRaw("<?xml version=\"1.0\"?>");
            xml.WriteStartElement("FDT");
            // The default namespace and the fdt prefix are declared on the root so the child
            // attributes can use fdt:busCategory.
            xml.WriteAttributeString("xmlns", null, null, "x-schema:FDTTopologyScanRequestSchema.xml");
            xml.WriteAttributeString("xmlns", "fdt", null, "x-schema:FDTDataTypesSchema.xml");

            // A null or empty range list means a scan mode request; otherwise only the listed
            // ranges are requested and ScanMode is not written.
            if (request.Ranges == null || request.Ranges.Count == 0)
            {
                xml.WriteStartElement("ScanMode");
                switch (request.ScanMode)
                {
                    case Fdt.Communication.ScanMode.OpenGui:
                        {
                            xml.WriteAttributeString("scanMode", "openGUI");
                            break;
                        }

                    // Every mode other than OpenGui maps to allAddresses.
                    default:
                        {
                            xml.WriteAttributeString("scanMode", "allAddresses");
                            break;
                        }
                }

                // Example output: <FDT ...><ScanMode scanMode="allAddresses"
                // fdt:busCategory="..."/></FDT>.
                xml.WriteAttributeString("fdt:busCategory", request.ProtocolId.ToString("D"));
                xml.WriteEndElement();
            }
            else
            {
                xml.WriteStartElement("BusAddressRanges");
                xml.WriteAttributeString("fdt:busCategory", request.ProtocolId.ToString("D"));
                // Each range becomes one BusAddressRange element carrying its begin and end
                // address strings.
                foreach (var busAddressRange in request.Ranges)
                {
                    xml.WriteStartElement("BusAddressRange");
                    xml.WriteAttributeString("busAddressBegin", busAddressRange.RangeBegin.Address);
                    xml.WriteAttributeString("busAddressEnd", busAddressRange.RangeEnd.Address);
                    xml.WriteEndElement();
                }

                xml.WriteEndElement();
            }

            xml.WriteEndElement();
            xml.Close();

            string xmlopen = s.ToString();
            return xmlopen;
        }

        #endregion

        #region FdtXmlTransformer

        /// <summary>
        /// Registers a DTM for receiving HardwareScan responses
        /// </summary>
        private void RegisterHardwareScan()
        {
            this.Fdt1DtmContainer.ScanHardwareResponse = this.ScanHardwareEvent;
        }

        /// <summary>
        /// Un-registers a DTM for receiving HardwareScan responses
        /// </summary>
        private void UnregisterHardwareScan()
        {
            this.Fdt1DtmContainer.ScanHardwareResponse = null;
        }

        /// <summary>
        /// Transforms the passed string according to FDT 1.2.1
        /// </summary>
        /// <param name="xmlScanResult">The string, which should be transformed.</param>
        /// <returns>The transformed string.</returns>
        private string TransformFdt121(string xmlScanResult)
        {
            DtmIdentTransformer transformer = new DtmIdentTransformer(this);
            // The bus category of the response takes precedence over that of the request.
            string protocolId = GetProtocollId(xmlScanResult);

            if (string.IsNullOrEmpty(protocolId) && this._scanRequest != null)
            {
                // Only ScanChannel sets _scanRequest; a hardware scan asks for no protocol, so its
                // response must name one.
                protocolId = this._scanRequest.ProtocolId.ToString("D");
            }

            // The schema path is handed to the transformer as its input directory.
            string inPath = Settings.FdtXmlSchemaPath;
            string transformation = transformer.TransformAccordingFdt121(xmlScanResult, protocolId, inPath);

            return transformation;
        }

        /// <summary>
        /// Transforms the passed string according to FDT 1.2
        /// </summary>
        /// <param name="xmlScanResult">The string, which should be transformed.</param>
        /// <returns>The transformed string.</returns>
        private string TransformFdt12(string xmlScanResult)
        {
            string transformationPath = string.Empty;

            // On this path the protocol id of the request, not of the response, selects the
            // stylesheet.
            var protocolId = this._scanRequest.ProtocolId;
            // HART, FF and PROFIBUS use fixed stylesheet names passed as they are; only other
            // buses read the name from the response.
            if (protocolId == FdtCategories.Hart)
            {
                transformationPath = "HartTransformation.xsl";
            }
            else if (FdtCategories.IsFfHx(protocolId))
            {
                transformationPath = "FFTransformation.xsl";
            }
            else if (FdtCategories.IsProfibusDpvx(protocolId))
            {
                transformationPath = "ProfibusTransformation.xsl";
            }
            else
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xmlScanResult);

                XmlAttribute attribute = null;
                XmlElement element = doc.DocumentElement;
                // The stylesheet name is only read from a TopologyScan root's transformationFile
                // attribute.
                if (element != null && element.LocalName.Equals("TopologyScan"))
                {
                    attribute = element.Attributes["transformationFile"];
                }

                if (attribute != null)
                {
                    transformationPath = attribute.Value;
                }

                if (!string.IsNullOrEmpty(transformationPath))
                {
                    string schemaPath = Settings.FdtXmlSchemaPath;
                    if (!string.IsNullOrEmpty(schemaPath))
                    {
                        // Path.Combine returns a rooted file name unchanged, so an absolute
                        // transformationFile ignores the schema path.
                        transformationPath = Path.Combine(schemaPath, transformationPath);
                    }

                    // A missing file is treated like no stylesheet and leads to the exception
                    // below.
                    if (!File.Exists(transformationPath))
                    {
                        transformationPath = string.Empty;
                    }
                }

                if (string.IsNullOrEmpty(transformationPath))
                {
                    string exMsg = string.Format(
                        CultureInfo.InvariantCulture,
                        ScanManagerResources.RuntimeFrameExceptionCannotTransformFdt12ScanResult,
                        protocolId);
                    throw new RuntimeFrameException(this, exMsg);
                }
            }

            DtmIdentTransformer transformer = new DtmIdentTransformer(this);
            string transformation = transformer.TransformAccordingFdt12(xmlScanResult, transformationPath);

            return transformation;
        }

        /// <summary>
        /// Gets the result state of the passed string.
        /// </summary>
        /// <param name="xmlResult">The string to check.</param>
        /// <returns>Returns the result state of the passed string.</returns>
        private ScanResult.resultStateEnum GetResultState(string xmlResult)
        {
            string resultState = GetScanIdentificationAttribute("resultState", xmlResult);

            // Values are compared case-sensitively; a missing attribute yields an empty string and
            // ends in the default branch.
            switch (resultState)
            {
                case "provisional":
                    {
                        return ScanResult.resultStateEnum.provisional;
                    }

                case "final":
                    {
                        return ScanResult.resultStateEnum.final;
                    }

                case "error":
                    {
                        return ScanResult.resultStateEnum.error;
                    }

                // An unknown or missing resultState makes the whole response invalid.
                default:
                    {
                        string exMsg = ScanManagerResources.RuntimeFrameExceptionScanResponseInvalid;
                        throw new RuntimeFrameException(this, exMsg);
                    }
            }
        }

        /// <summary>
        /// Creates a ScanResult.
        /// </summary>
        /// <param name="independentXml">The transformed string.</param>
        /// <param name="isFdt12">Indicates if the passed strings are FDT 1.2 xml.</param>
        /// <param name="xmlScanResult">The original string.</param>
        /// <returns>Returns a ScanResult, which contains values of the passed parameters.</returns>
        private ScanResult CreateScanResult(string independentXml, bool isFdt12, string xmlScanResult)
        {
            try
            {
                // Runs against the transformed XML, so the transformation must keep resultState on
                // the first element.
                ScanResult.resultStateEnum resultState = this.GetResultState(independentXml);

                string protocolId = GetProtocollId(independentXml);

                if (string.IsNullOrEmpty(protocolId))
                {
                    // A hardware scan has no request; its protocol is the one its response names.
                    protocolId = this._scanRequest != null ? this._scanRequest.ProtocolId.ToString("D") : GetProtocollId(xmlScanResult);
                }

                // For an error result no transformed XML is passed on; the original response is
                // always kept.
                string transformationResultXml = resultState == ScanResult.resultStateEnum.error
                    ? null : independentXml;

                Fdt12xScanResult scan =
                    new Fdt12xScanResult(protocolId, resultState, transformationResultXml, xmlScanResult, isFdt12);

                return scan;
            }
            catch (Exception e)
            {
                // Any failure above, including an invalid result state, is rewrapped with its
                // message appended.
                string exceptionMessage =
                    ScanManagerResources.RuntimeFrameExceptionScanresultCanNotBeAssembled + "\n" + "(" + e.Message + ")";
                throw RuntimeFrameException.GetCausalException(this, exceptionMessage, e);
            }
        }

        #endregion

        #region EventHandling Methods
        /// <summary>
        /// Event handler for scan hardware response events.
        /// </summary>
        /// <param name="sender">The sender object.</param>
        /// <param name="invokeId">Id of the invoked response event.</param>
        /// <param name="xmlScanResult">The received string.</param>
        private void ScanHardwareEvent(object sender, string invokeId, string xmlScanResult)
        {
            // Scan state and progress are reset before the transformation, which may throw.
            this.IsScanActive = false;
            this.Fdt1DtmContainer.OnDtmProgressOperationStopped();
            // Hardware responses are always treated as FDT 1.2.1, also shown by the false flag
            // below.
            string transformedResponse = this.TransformFdt121(xmlScanResult);

            // One response ends a hardware scan; there is no provisional state on this path.
            this.UnregisterHardwareScan();

            ScanResult res = this.CreateScanResult(transformedResponse, false, xmlScanResult);
            if (res == null)
            {
                this.LogEvent(LogEventTypeEnum.error,
                    ScanManagerResources.LogErrorIDtmScanEventsOnScanHardwareResponseCallContainsNoData);
            }

            if (this._hardwareScanFinishedCallback != null)
            {
                this._hardwareScanFinishedCallback.Invoke(this, this.Fdt1DtmContainer.DtmId, res);
            }

            // Cleared only after the callback has run.
            this.Fdt1DtmContainer.SetDtmBusyState(false);
        }

        /// <summary>
        /// Event handler for scan response events.
        /// </summary>
        /// <param name="sender">The sender object.</param>
        /// <param name="invokeId">Id of the invoked response event.</param>
        /// <param name="xmlScanResult">The received string.</param>
        private void ScanEvent(object sender, string invokeId, string xmlScanResult)
        {
            try
            {
                // The format is detected per response, not from the flag passed to ScanChannel.
                bool isFdt12 = IsFdt12(xmlScanResult);
                string transformedResponse =
                    isFdt12 ? this.TransformFdt12(xmlScanResult) : this.TransformFdt121(xmlScanResult);

                ScanResult res = this.CreateScanResult(transformedResponse, isFdt12, xmlScanResult);
                if (res == null)
                {
                    this.UnregisterScan();

                    this.LogEvent(LogEventTypeEnum.error, ScanManagerResources.LogErrorIDtmScanEventsScanResponseCallContainsNoData);

                    if (this._dtmScanFinishedCallback != null)
                    {
                        this._dtmScanFinishedCallback.Invoke(
                            this,
                            this.Fdt1DtmContainer.DtmId,
                            null);
                    }

                    return;
                }

                // Provisional results only report progress and keep the scan registered and
                // active; final and error end it.
                switch (res.ResultState)
                {
                    case ScanResult.resultStateEnum.final:
                    case ScanResult.resultStateEnum.error:
                        {
                            // Unregistered before the callback, so no further response is
                            // processed for this scan.
                            this.UnregisterScan();
                            this.IsScanActive = false;

                            if (this._dtmScanFinishedCallback != null)
                            {
                                this._dtmScanFinishedCallback.Invoke(
                                    this,
                                    this.Fdt1DtmContainer.DtmId,
                                    res);
                            }

                            this.Fdt1DtmContainer.SetDtmBusyState(false);
                            break;
                        }

                    case ScanResult.resultStateEnum.provisional:
                        {
                            if (this._dtmScanProgressCallback != null)
                            {
                                this._dtmScanProgressCallback.Invoke(
                                    this,
                                    this.Fdt1DtmContainer.DtmId,
                                    res);
                            }

                            break;
                        }
                }
            }
            catch (Exception e)
            {
                // Callers always receive a finished notification, with null, before the exception
                // is raised to the sender of the response.
                if (this._dtmScanFinishedCallback != null)
                {
                    this._dtmScanFinishedCallback.Invoke(
                        this,
                        this.Fdt1DtmContainer.DtmId,
                        null);
                }

                this.UnregisterScan();
                this.IsScanActive = false;
                this.Fdt1DtmContainer.SetDtmBusyState(false);

                string exceptionMessage = ScanManagerResources.RuntimeFrameExceptionScanResponseInvalid + Environment.NewLine + "(" + e.Message + ")";
                // Rethrown after cleanup, so the manager is ready for a new scan even though the
                // response failed.
                throw RuntimeFrameException.GetCausalException(this, exceptionMessage, e);
            }
        }
        #endregion

        #region ScanChannel
        /// <summary>
        /// Performs an FDT 1.2 scan.
        /// </summary>
        private void ScanChannelAccordingFdt12()
        {
            // Checked before any state is set, so a missing interface leaves the manager idle.
            var subTopology = this.FdtChannel as IFdtChannelSubTopology;
            if (subTopology == null)
            {
                string exMsg = RuntimeFrameResources.DTMFunctionNotSupportedExceptionIFdtChannelSubTopologyNotImplemented;
                throw new DTMFunctionNotSupportedException(this, this.DtmId, exMsg);
            }

            // Marked active and registered before the request so that a response during the call
            // is handled.
            this.IsScanActive = true;
            this.RegisterScan();

            string msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelSubTopologyScanRequestCallPerforming, this._scanInvokeId);
            this.LogDtmEvent(LogEventTypeEnum.info, msg);

            bool refused;
            try
            {
                // Only the invoke id is sent; ranges and scan mode of the request are not used on
                // this path.
                refused = subTopology.ScanRequest(this._scanInvokeId);
            }
            catch
            {
                // The original exception is not attached; only the invoke id appears in the
                // message.
                this.IsScanActive = false;
                this.UnregisterScan();

                string exMsg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelSubTopologyScanRequestCallThrewException, this._scanInvokeId);
                throw new DTMScanRequestException(
                    this, this.Fdt1DtmContainer.DtmId, exMsg);
            }

            // A false return means the request was not taken; the state is rolled back before
            // throwing.
            if (!refused)
            {
                this.IsScanActive = false;
                this.UnregisterScan();

                string exMsg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelSubTopologyScanRequestCallRefused, this._scanInvokeId);
                throw new DTMScanRequestException(
                    this, this.Fdt1DtmContainer.DtmId, exMsg);
            }
        }

        /// <summary>
        /// Performs an FDT 1.2.1 scan.
        /// </summary>
        /// <param name="request">The request to handle.</param>
        private void ScanChannelAccordingFdt121(ScanRequest request)
        {
            this.IsScanActive = true;
            this.RegisterScan();

            string msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelScanScanRequestCallPerforming, this._scanInvokeId);
            this.LogDtmEvent(LogEventTypeEnum.info, msg);

            bool refused;
            try
            {
                // Built inside the try so that a failure while writing the XML takes the same
                // rollback path as a failed call.
                string xml = CreateXml(request);
                refused = ((IFdtChannelScan)this.FdtChannel).ScanRequest(this._scanInvokeId, xml);
            }
            catch (Exception ex)
            {
                this.IsScanActive = false;
                this.UnregisterScan();

                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelScanScanRequestCallThrewException, this._scanInvokeId);
                this.LogDtmEvent(LogEventTypeEnum.exception, message);
                throw new DTMScanRequestException(this, this.Fdt1DtmContainer.DtmId, message, ex);
            }

            // A false return means the channel did not take the request.
            if (!refused)
            {
                this.IsScanActive = false;
                this.UnregisterScan();

                string exMsg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtChannelScanScanRequestCallRefused, this._scanInvokeId);
                throw new DTMScanRequestException(this, this.Fdt1DtmContainer.DtmId, exMsg);
            }
        }
        #endregion

        #region Helper functions
        private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            this.Fdt1DtmContainer.LogDtmEvent(eventType, message, parameters);
        }
        #endregion
    }
}
