/*
 * Handles the FDT 1.x side of one DTM proxy: opening and closing its ActiveX and application user
 * interfaces, answering user dialog requests, invoking functions, uploading and downloading
 * parameters, and opening documents. Incoming FDT calls first run the base handler. Calls whose
 * system tag names another DTM are forwarded through DtmContainerManagerFdt1.LoadDtmAndExecute;
 * the rest are handled here. Opened user interfaces are kept as TrackedGuiContainer entries in a
 * list guarded by _dtmGuiContainersSync, and adding or removing an entry raises OnDtmUiOpening or
 * OnDtmUiClosed. Long-running requests store an id and set progress and busy state, which the
 * matching finish callbacks clear before raising events, optionally posted through an
 * ISynchronizationContext. The functions XML from the DTM is cached until the DTM moves from
 * running to configured.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml;
using Fdt.Dtm.Functions;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1;
using MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Callbacks.DTMDialog;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Provides all functions required for DTM processing.
    /// </summary>
    internal abstract partial class DtmFunctions :
        DtmStateMachineFdt1
    {
        #region Constructors

        /// <summary>
        /// Puts all tracking state into its idle form: no scan, upload/download, invocation or
        /// request id pending, an empty container list with its own lock object, and an empty
        /// functions cache, so the first GetDtmFunctions call has to ask the DTM. The UI close
        /// timeout is read from Settings once here and later handed to every container this class
        /// creates.
        /// </summary>
        protected DtmFunctions(IBaseAspects aspects) : 
                base(aspects)
        {
            _dtmCloseUiRequestTimeout = Settings.GetDtmCloseUiRequestTimeout();
            _dtmGuiContainers = new List<TrackedGuiContainer>();
            _dtmGuiContainersSync = new object();
            _invokeId = string.Empty;
            _invokedFunctionId = string.Empty;
            SetScanActiveFlag(false);
            _pendingScanRequestId = string.Empty;
            SetUploadDownloadActiveFlag(false);
            _requestId = string.Empty;
            // An empty string marks the cache as empty; GetDtmFunctions treats null or empty as a
            // cache miss, and ClearCachedFunctions resets it to this same value.
            _dtmFunctionsXmlString = string.Empty;
        }

        #endregion

        #region Events, Delegates

        #endregion

        #region Properties

        /// <summary>
        /// Returns whether an opened user interface of the DTM instance exists or not.
        /// </summary>
        public bool HasOpenUserInterfaces => _dtmGuiContainers.Count > 0;

        /// <summary>
        /// Returns whether an upload or download (= configuration) instance is still
        /// active.
        /// </summary>
        protected bool IsUploadOrDownloadActive => _uploadOrDownloadActive;

        /// <summary>
        /// Sets the flag behind IsUploadOrDownloadActive. UploadParameterRequest and
        /// DownloadParameterRequest set it before sending their request; the finish callbacks,
        /// CancelOperationRequest and the request error paths clear it.
        /// </summary>
        private void SetUploadDownloadActiveFlag(
            bool active
            )
        {
    
            _uploadOrDownloadActive = active;
        }

        /// <summary>
        /// Returns whether a scan instance is still active.
        /// </summary>
        protected bool IsScanActive => _scanActive;

        /// <summary>
        /// Sets the flag behind IsScanActive; OnScanResponse clears it together with the pending
        /// scan request id before subscribers are notified.
        /// </summary>
        private void SetScanActiveFlag(
            bool active
            )
        {

            _scanActive = active;
        }

        /// <summary>
        /// Returns whether a dialog box of the DTM is currently opened or not.
        /// </summary>
        public bool HasOpenUserDialog => _inSendDialogRequest;

        /// <summary>
        /// UserDialog sets this on entry and clears it in its finally block, so HasOpenUserDialog
        /// reads true only while a dialog request is in progress, including the time the
        /// environment's ShowDialog call blocks and the time spent forwarding to another DTM.
        /// </summary>
        private void SetSendDialogActiveFlag(
            bool active
            )
        {

            _inSendDialogRequest = active;
        }

        #endregion

        #region Methods, Indexers, Operators

        /// <summary>
        /// Handles the event that a DTM application was closed.
        /// </summary>
        /// <param name="invokeId">Invoke id of the closed application.</param>
        public override void OnApplicationClosed(
            string invokeId
            )
        {
            // The base handler runs for every closed application, even one with no tracked
            // container here.
            base.OnApplicationClosed(invokeId);
            // Matches against the tracked InstanceId, which is the container's InvokeId at
            // registration or a generated GUID, compared case-insensitively.
            TrackedGuiContainer tracked = GetTrackedGuiContainerByInvokeId(
                invokeId
                );
            // An invoke id with no tracked container is ignored without error.
            if (tracked == null)
            {

                return;
            }
            // The container is notified first, then disposed, then unregistered; unregistering
            // raises OnDtmUiClosed when HasLoaded is set, so observers learn of the closure only
            // after the container has released its resources.
            tracked.Container.OnApplicationClosed();
            tracked.Container.Dispose();
            RemoveUserInterfaceContainerFromList(tracked);
        }


        /// <seealso cref="IDtmProxy.OpenDialogActiveXControlRequest"/>
        public override bool OpenDialogActiveXControlRequest(
            string systemTag,
            string functionCall
            )
        {
            // The base handler runs before the system tag is examined, so it sees every call,
            // including ones that are forwarded to another DTM.
            base.OpenDialogActiveXControlRequest(
                systemTag,
                functionCall
                );
            // The system tag identifies a DTM. When it differs from this DTM's id
            // (case-insensitive), the call is logged and handed to the DTM that owns the tag.
            if (!DtmId.Equals(
                systemTag,
                StringComparison.InvariantCultureIgnoreCase
                ))
            {
                string message = string.Format(
                    RuntimeFrameResources
                    .FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262267125),
                    DtmData.DeviceTypeInfo.Name
                    );
                LogEvent(
                    LogEventTypeEnum.Debug,
                    message
                    );
                // LoadDtmAndExecute receives the tag converted to a GUID and runs the same method
                // on the loaded proxy; the lambda casts that proxy to DtmFunctions, so the target
                // must derive from it.
                FuncResult<bool> result = DtmContainerManagerFdt1
                    .LoadDtmAndExecute(
                        GuidConverter.StringToGuid(systemTag),
                        proxy =>
                            ((DtmFunctions)proxy)
                            .OpenDialogActiveXControlRequest(
                                systemTag,
                                functionCall
                            )
                        );
                // When Executed is false, execution continues past this block and the UI is opened
                // by this DTM as a modal dialog.
                if (result.Executed)
                {

                    return result.Value;
                }
            }


            // True asks for a modal dialog. The function id is read from the function call XML and
            // resolved against the cached functions XML before the UI is opened.
            return RequestOpenActiveXControlUi(
                functionCall, 
                true
                );
        }


        /// <seealso cref="IDtmProxy.OpenChannelActiveXControlRequest"/>
        public override bool OpenChannelActiveXControlRequest(
            string channelPath,
            string functionCall
            )
        {

            // No system tag check is made here; the channel path itself names the owning DTM and
            // channel, which RequestChannelActiveXControlUi resolves.
            base.OpenChannelActiveXControlRequest(
                channelPath,
                functionCall
                );
            // The last argument false opens the channel UI as a normal window instead of a modal
            // dialog.
            return RequestChannelActiveXControlUi(
                channelPath, 
                functionCall, 
                false
                );
        }


        /// <seealso cref="IDtmProxy.OpenDialogChannelActiveXControlRequest"/>
        public override bool OpenDialogChannelActiveXControlRequest(
            string channelPath,
            string functionCall
            )
        {

            base.OpenDialogChannelActiveXControlRequest(
                channelPath,
                functionCall
                );

            // Same as the non-dialog channel request, except that the last argument true makes
            // StartChannelActiveX open a dialog and block in ShowModal.
            return RequestChannelActiveXControlUi(
                channelPath, 
                functionCall, 
                true
                );
        }


        /// <seealso cref="IDtmProxy.OpenActiveXControlRequest"/>
        public override bool OpenActiveXControlRequest(
            string systemTag,
            string functionCall
            )
        {
            base.OpenActiveXControlRequest(
                systemTag,
                functionCall
                );
            // Same forwarding rule as the dialog variant: a foreign system tag is logged and the
            // call is run on the DTM that owns it.
            if (!DtmId.Equals(
                systemTag,
                StringComparison.InvariantCultureIgnoreCase
                ))
            {
                string message = string.Format(
                    RuntimeFrameResources
                    .FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262267039),
                    DtmData.DeviceTypeInfo.Name
                    );
                LogEvent(
                    LogEventTypeEnum.Debug,
                    message
                    );
                FuncResult<bool> result = DtmContainerManagerFdt1
                    .LoadDtmAndExecute(
                        GuidConverter.StringToGuid(systemTag),
                        proxy =>
                            ((DtmFunctions)proxy)
                            .OpenActiveXControlRequest(
                                systemTag,
                                functionCall
                            )
                        );
                if (result.Executed)
                {

                    return result.Value;
                }
            }


            // Reached both for this DTM's own tag and when forwarding did not execute; false opens
            // a window rather than a modal dialog.
            return RequestOpenActiveXControlUi(functionCall, false);
        }


        /// <seealso cref="IDtmProxy.CloseActiveXControlRequest"/>
        public override bool CloseActiveXControlRequest(
            string invokeId
            )
        {

            base.CloseActiveXControlRequest(invokeId);


            // Closing is by invoke id only; the id is compared case-insensitively with the
            // InvokeId of each ActiveX container currently tracked.
            return RequestCloseActiveXControlUi(invokeId);
        }


        /// <seealso cref="IDtmProxy.CloseChannelActiveXControlRequest"/>
        public override bool CloseChannelActiveXControlRequest(
            string invokeId
            )
        {

            base.CloseChannelActiveXControlRequest(invokeId);


            // Channel UIs live in the same container list as device-level ActiveX UIs, so one
            // close path serves both kinds.
            return RequestCloseActiveXControlUi(invokeId);
        }


        /// <seealso cref="IDtmProxy.UserDialog"/>
        public override string UserDialog(
            string systemTag,
            string userDialog
            )
        {
            // Set before any other work and cleared in the finally block, so HasOpenUserDialog is
            // reset on every exit path, including exceptions and the early return of a forwarded
            // result.
            SetSendDialogActiveFlag(true);
            string resultXml;
            try
            {
                base.UserDialog(systemTag, userDialog);
                if (!DtmId.Equals(
                    systemTag,
                    StringComparison.InvariantCultureIgnoreCase
                ))
                {
                    string message = string.Format(
                        RuntimeFrameResources
                        .FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                        r.en(-1262267071),
                        DtmData.DeviceTypeInfo.Name
                        );
                    LogEvent(
                        LogEventTypeEnum.Debug,
                        message
                    );
                    FuncResult<string> delegated = DtmContainerManagerFdt1
                        .LoadDtmAndExecute(
                            GuidConverter.StringToGuid(systemTag),
                            proxy =>
                            ((DtmFunctions)proxy).UserDialog(
                                systemTag,
                                userDialog
                            )
                        );
                    // When forwarding did not execute, the dialog is answered by this DTM below.
                    if (delegated.Executed)
                    {
                        return delegated.Value;
                    }
                }
                XmlNamespaceManager namespaceManager;
                // ValidateXmlData parses the request and returns a namespace manager; two more
                // prefixes are registered on it so the XPath selections that follow resolve.
                XmlDocument document = ValidateXmlData(
                    userDialog,
                    out namespaceManager
                    );
                namespaceManager.AddNamespace(
                    r.en(-1262256192),
                    r.en(-1262267214)
                    );
                namespaceManager.AddNamespace(
                    r.en(-1262259671),
                    r.en(-1262259361)
                    );
                // The request must contain this element as an XmlElement; every dialog setting
                // below is read from its attributes and child elements.
                XmlElement dialogElement = (XmlElement)document.SelectSingleNode(
                    r.en(-1262267254),
                    namespaceManager
                    );
                XmlAttribute attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267158)
                    );
                // A missing attribute defaults to Information. A present one goes through
                // Enum.Parse, which matches member names case-sensitively or accepts a numeric
                // value, and throws ArgumentException for anything else; that exception leaves the
                // method after the finally block has run.
                MessageTypeEnum messageType = attribute == null
                    ? MessageTypeEnum.Information
                    : (MessageTypeEnum)Enum
                    .Parse(
                        typeof( MessageTypeEnum ),
                        attribute.Value
                    );
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267180)
                    );
                // Buttons default to Ok when the attribute is absent; parsing follows the same
                // Enum.Parse rules as the message type.
                MessageButtonsEnum buttons = attribute == null
                    ? MessageButtonsEnum.Ok
                    : (MessageButtonsEnum)Enum
                    .Parse(
                        typeof( MessageButtonsEnum ),
                        attribute.Value
                    );
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267199)
                    );
                // The default button falls back to One when the attribute is absent.
                DefaultMessageButtonsEnum defaultButton = attribute == null
                    ? DefaultMessageButtonsEnum.One
                    : (DefaultMessageButtonsEnum)Enum
                    .Parse(
                        typeof(
                            DefaultMessageButtonsEnum
                        ),
                        attribute.Value
                    );
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267346)
                    );
                // Caption, detail text and extra text each default to an empty string when their
                // attribute is absent.
                string caption = attribute == null ? string.Empty : attribute.Value;
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267358)
                    );
                string detailText = attribute == null ? string.Empty : attribute.Value;
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267375)
                    );
                string extraText = attribute == null ? string.Empty : attribute.Value;
                // The message text is built from child line elements: each matching element adds
                // the value of one attribute, elements without that attribute are skipped, and the
                // values are joined with new lines. For example two lines "A" and "B" give "A", a
                // new line, then "B"; no matching lines give an empty message.
                List<string> lines = new List<string>();
                XmlNodeList lineNodes = dialogElement
                    .SelectNodes(
                        r.en(-1262267389),
                        namespaceManager
                        );
                if (lineNodes != null &&
                    lineNodes.Count > 0)
                {
                    // SelectNodes can return nodes that are not elements; the as-cast below drops
                    // them.
                    foreach (object lineNode in lineNodes)
                    {
                        XmlElement lineElement =
                            lineNode as XmlElement;
                        if (lineElement != null)
                        {
                            attribute = lineElement.GetAttributeNode(
                                r.en(-1262267283)
                                );
                            if (attribute != null)
                            {
                                lines.Add(attribute.Value);
                            }
                        }
                    }
                }
                // System.Environment is written out in full because Environment inside this class
                // refers to the proxy's environment property.
                string messageText = string.Join(
                    System.Environment.NewLine,
                    lines.ToArray()
                    );
                // No is the answer written back whenever no dialog is actually shown, for example
                // when the setting below disables dialogs or the environment has no GUI.
                ResultMessageEnum dialogResult = ResultMessageEnum.No;
                // Dialogs are shown unless the setting read here, which defaults to true, turns
                // them off.
                bool showDialog = Settings.GetSetting(
                    r.en(-1262267298),
                    true
                    );
                // The response origin starts as a configured value with its own default and is
                // replaced below only when the environment GUI really shows the dialog.
                string responseOrigin = Settings.GetSetting(
                    r.en(-1262267489),
                    r.en(-1262267434)
                    );
                // Both a true setting and an existing environment with a GUI are needed; otherwise
                // the configured origin and the No answer are returned.
                if (showDialog &&
                    Environment != null)
                {
                    IEnvironmentGui environmentGui = Environment.EnvironmentGui;
                    if (environmentGui != null)
                    {
                        // The origin is switched before ShowDialog, so it records that the answer
                        // came from the environment GUI.
                        responseOrigin = r.en(-1262267445);
                        dialogResult = environmentGui
                            .ShowDialog(
                                DtmId,
                                messageText,
                                caption,
                                buttons,
                                messageType,
                                defaultButton,
                                detailText,
                                extraText
                            );
                    }
                }
                // The result attribute is reused when the request already has it and created empty
                // otherwise, so the response carries exactly one such attribute;
                // dialogResult.ToString writes the enum member name, for example "No".
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267588)
                    )
                    ?? dialogElement.SetAttributeNode(
                    r.en(-1262267588),
                    string.Empty
                    );
                attribute.Value = dialogResult.ToString();
                // The origin attribute follows the same reuse-or-create rule as the result
                // attribute.
                attribute = dialogElement.GetAttributeNode(
                    r.en(-1262267608)
                    )
                    ?? dialogElement.SetAttributeNode(
                    r.en(-1262267608),
                    string.Empty
                    );
                attribute.Value = responseOrigin;
                // The response is the request document changed in place, so all other content of
                // the request is echoed back to the DTM.
                resultXml = document.OuterXml;
            }
            finally
            {
                SetSendDialogActiveFlag(false);
                // Whenever the container manager exists, it is told to postpone DTM collection
                // after each dialog request, whether the dialog succeeded or threw.
                if (DtmContainerManagerFdt1 != null)
                {
                    DtmContainerManagerFdt1
                        .PostponeDtmCollection();
                }
            }

            return resultXml;
        }


        /// <seealso cref="IDtmCallbacks.OnInvokedFunctionFinished"/>
        public override void OnInvokedFunctionFinished(
            string invokeId,
            bool success
            )
        {
            base.OnInvokedFunctionFinished(invokeId, success);
            // Progress, busy state and the in-progress flag are cleared for any finished
            // invocation, whatever its invoke id.
            _dtmFunctionInProgress = false;
            SetDtmBusyState(false);
            OnDtmProgressOperationStopped();
            // The finished event is raised only when the invoke id matches the GUID stored by
            // InvokeDtmFunction. It reports the function id stored at that time with an empty
            // FunctionResult.
            if (_invokeId == invokeId)
            {
                RaiseDtmFunctionFinishedEvent(
                    _invokedFunctionId,
                    success,
                    new FunctionResult()
                );
            }
        }


        /// <seealso cref="IDtmCallbacks.OnStateChanged"/>
        public override void OnStateChanged(
            string systemTag,
            string state
            )
        {
            base.OnStateChanged(systemTag, state);
            // Only the state string is passed on to RaiseDtmStateChanged; the system tag is used
            // by the base handler alone.
            RaiseDtmStateChanged(state);
        }


        /// <seealso cref="IDtmCallbacks.OnUploadFinished"/>
        public override void OnUploadFinished(
            string invokeId,
            bool success
            )
        {
            base.OnUploadFinished(invokeId, success);


            // Undoes what UploadParameterRequest set up, in this order: progress, the active flag,
            // the stored request id and the busy state, then raises the upload finished event.
            OnDtmProgressOperationStopped();

            SetUploadDownloadActiveFlag(false);

            _requestId = string.Empty;
            SetDtmBusyState(false);
            RaiseDtmUploadFinishedEvent(invokeId, success);
        }


        /// <seealso cref="IDtmCallbacks.OnDownloadFinished"/>
        public override void OnDownloadFinished(
            string invokeId,
            bool success
            )
        {
            base.OnDownloadFinished(invokeId, success);


            // Mirrors OnUploadFinished for downloads: progress, active flag, request id and busy
            // state are reset before the download finished event is raised.
            OnDtmProgressOperationStopped();

            SetUploadDownloadActiveFlag(false);

            _requestId = string.Empty;
            SetDtmBusyState(false);
            RaiseDtmDownloadFinishedEvent(invokeId, success);
        }


        /// <seealso cref="IDtmCallbacks.OnScanResponse"/>
        public override void OnScanResponse(
            string invokeId,
            string response
            )
        {
            base.OnScanResponse(invokeId, response);
            // State is reset before subscribers run, so IsScanActive already reads false inside a
            // ScanResponse handler.
            SetScanActiveFlag(false);

            _pendingScanRequestId = string.Empty;
            try
            {
                // The delegate is copied to a local so an unsubscribe between the null check and
                // the call cannot leave a null delegate to invoke.
                DTMScanEventHandler handler = ScanResponse;
                if (handler != null)
                {
                    handler(this, invokeId, response);
                }
            }
            catch (Exception exception)
            {
                // A subscriber's exception is logged and not rethrown, so it does not propagate
                // back into the DTM's callback.
                LogEvent(
                    LogEventTypeEnum.Exception,
                    exception.Message,
                    exception
                );
            }
        }


        /// <seealso cref="IDtmCallbacks.OnProgress"/>
        public override void OnProgress(
            string invokeId,
            string title,
            short percent,
            bool show
            )
        {
            base.OnProgress(invokeId, title, percent, show);

            // The list is a copy made under the lock, so containers can be added or removed while
            // they are being notified. Title, percent and show go only to the base handler; each
            // container's OnProgress takes no arguments.
            ReadOnlyCollection<DtmGuiContainerBase> containers =
                GetGuiContainers();
            foreach (var container in containers)
            {
                container.OnProgress();
            }
        }

        /// <summary>
        /// Starts the <see cref="IFdtChannelActiveXInformation"/> instance.
        /// </summary>
        /// <param name="isDialog">Specifies whether the user interface
        /// to start represents a modal dialog or not.</param>
        public void StartChannelActiveX(
            string functionId,
            XmlElement functionElement,
            IFdtChannel channel,
            bool isDialog,
            bool containerOption,
            string containerData
            )
        {
            // Reads UI settings from the optional function element, builds the function call XML,
            // asks the channel for the ActiveX ProgID, then registers a container, opens a dialog
            // or window for it and starts the control. A null function element leaves the name and
            // argument empty and the option flag false.
            string functionXml = functionElement == null
                ? string.Empty
                : functionElement.OuterXml;
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions035,
                functionXml
                );
            string name = string.Empty;
            string functionArgument = string.Empty;
            bool optionFlag = false;
            bool isIndividualName = false;
            if (functionElement != null)
            {
                // The namespace manager uses the element's own name table; three prefixes are
                // registered for the XPath lookups on this element.
                XmlNamespaceManager namespaceManager =
                    new XmlNamespaceManager(
                        functionElement
                        .OwnerDocument
                        .NameTable
                    );
                namespaceManager.AddNamespace(
                    r.en(-1262256192),
                    r.en(-1262267621)
                    );
                namespaceManager.AddNamespace(
                    r.en(-1262259356),
                    r.en(-1262259433)
                    );
                namespaceManager.AddNamespace(
                    r.en(-1262259659),
                    r.en(-1262259531)
                    );
                XmlElement argumentElement =
                    (XmlElement)functionElement.SelectSingleNode(
                        r.en(-1262267540),
                        namespaceManager
                        );
                // A missing argument element or argument attribute leaves the argument empty,
                // which is then sent as part of the function call XML.
                if (argumentElement != null)
                {
                    XmlAttribute argumentAttribute =
                        argumentElement.GetAttributeNode(
                            r.en(-1262258626)
                            );
                    if (argumentAttribute != null)
                    {
                        functionArgument = argumentAttribute.Value;
                    }
                }
                // The option flag defaults to whether the element has one particular name, and the
                // same test picks which attribute may override it. For example an element of that
                // name without its attribute gives true, any other element without its attribute
                // gives false.
                optionFlag = functionElement.Name == r.en(-1262258527);
                XmlAttribute optionAttribute =
                    functionElement.GetAttributeNode(
                        optionFlag
                        ? r.en(-1262267578)
                        : r.en(-1262267562)
                );
                if (optionAttribute != null)
                {
                    // XmlConvert.ToBoolean accepts only "true", "false", "1" or "0" (surrounding
                    // whitespace allowed) and throws FormatException for anything else, before any
                    // container exists.
                    optionFlag = XmlConvert
                        .ToBoolean(
                            optionAttribute.Value
                            );
                }
                // GetDefaultName prefers an individual name node, then a non-empty attribute, then
                // a second attribute, and reports through isIndividualName which source was used.
                name = GetDefaultName(
                    functionElement,
                    namespaceManager,
                    out isIndividualName
                );
            }
            // The operation phase passed into the call XML depends on the FDT version supported by
            // the device type.
            OperationPhaseEnum operationPhase =
                UserInformation.GetValidOperationPhase(
                    DtmData.DeviceTypeInfo.
                        SupportedFDTVersion
                );
            string functionCallXml =
                Runtime.Utilities.Fdt1.XmlFunctions
                .CreateFunctionCallXml(
                    functionId,
                    functionArgument,
                    operationPhase
                );
            XmlNamespaceManager callNamespaceManager;
            // Only the check matters here: the document and namespace manager are discarded, and
            // call XML that ValidateXmlData rejects stops the method before anything is sent to
            // the channel.
            ValidateXmlData(
                functionCallXml,
                out callNamespaceManager
                );
            // The channel must expose IFdtChannelActiveXInformation; otherwise the function is
            // reported as not supported before any container or window exists.
            var activeXInformation = channel as
                IFdtChannelActiveXInformation;
            if (activeXInformation == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this,
                    DtmId,
                    DtmContainerResources.DTMFunctions036
                    );
            }
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions037
            );
            string progId;
            try
            {
                progId = activeXInformation
                    .GetChannelActiveXProgId(
                        functionCallXml
                    );
            }
            catch (Exception exception)
            {
                // Any failure from the channel while getting the ProgID is wrapped in DTMException
                // with the original as the inner exception.
                throw new DTMException(
                    this,
                    DtmId,
                    DtmContainerResources
                    .DTMFunctions038,
                    exception
                );
            }
            // An environment and its GUI are both required to host the control; both are checked
            // before the container is created, so a failure here leaves nothing to undo.
            if (Environment == null)
            {
                throw new RuntimeFrameException(
                    this,
                    DtmContainerResources
                    .DTMFunctions005
                );
            }
            IEnvironmentGui environmentGui = Environment
                .EnvironmentGui;
            if (environmentGui == null)
            {
                throw new RuntimeFrameException(
                    this,
                    DtmContainerResources
                    .DTMFunctions033
                );
            }
            string message = string.Format(
                CultureInfo.InvariantCulture,
                DtmContainerResources
                .DTMFunctions040,
                progId
            );
            LogEvent(
                LogEventTypeEnum.Debug,
                message
                );
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions054
            );
            // Unlike OpenDtmUserInterface, which passes null, the channel is given to the
            // container here together with the close timeout read in the constructor.
            DtmActiveXContainer activeXContainer =
                new DtmActiveXContainer(
                    this,
                    Fdt12XDtmObject,
                    DtmData.DeviceTypeInfo,
                    _dtmCloseUiRequestTimeout,
                    containerOption,
                    containerData,
                    channel
                );
            // Registration raises OnDtmUiOpening and records the function id; the handlers below
            // dispose and unregister the container when starting fails.
            AddGuiContainer(functionId, activeXContainer);
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions043
            );
            IEnvironmentWindow window;
            // Dialogs take no function id or default flags; windows opened for channel UIs are
            // always passed true for both default flags.
            if (isDialog)
            {
                window = environmentGui.OpenDialog(
                    DtmId,
                    name,
                    isIndividualName,
                    optionFlag,
                    activeXContainer
                );
            }
            else
            {
                window = environmentGui.OpenWindow(
                    DtmId,
                    name,
                    functionId,
                    true,
                    true,
                    isIndividualName,
                    optionFlag,
                    activeXContainer
                );
            }
            // A failure while starting the control first closes the window, then the outer handler
            // disposes and unregisters the container. A failure in ShowModal skips the window
            // close and goes straight to the outer cleanup. Both rethrow the original exception.
            try
            {
                try
                {
                    activeXContainer
                        .StartActiveXControl(
                            progId,
                            functionCallXml,
                            window,
                            optionFlag
                        );
                }
                catch (Exception)
                {
                    window.CloseWindow();
                    throw;
                }
                if (isDialog)
                {
                    // ShowModal is reached only after the control has started, and only for
                    // dialogs.
                    activeXContainer.ShowModal();
                }
            }
            catch (Exception)
            {
                activeXContainer.Dispose();
                RemoveUserInterfaceContainerFromList(
                    activeXContainer
                );
                throw;
            }
        }

        /// <summary>
        /// Gets the documentation xml from the IDtmDocumentation
        /// for the function with the given id.
        /// </summary>
        /// <param name="functionId">Id of the function.</param> 
        /// <returns>The documentationXml from the IDtmDocumentation.</returns> 
        public string GetDocumentationXml(
            string functionId 
            )
        {
            // Null and empty ids are told apart, so callers get ArgumentNullException for null and
            // ArgumentException for an empty string.
            if (string.IsNullOrEmpty(functionId))
            {
                if (functionId == null)
                {
                    throw new ArgumentNullException(
                        r.en(-1262267738),
                        RuntimeFrameResources.
                            ArgumentNullExceptionInvalidFunctionId
                        );
                }
                throw new ArgumentException(
                    RuntimeFrameResources.
                        ArgumentExceptionInvalidFunctionId,
                    r.en(-1262267751)
                    );
            }
            string message = string.Format(
                CultureInfo.InvariantCulture, 
                DtmContainerResources.
                    DTMFunctions045, 
                functionId
                );
            LogEvent(
                LogEventTypeEnum.Trace,
                message
                );
            // The DTM object must implement IDtmDocumentation; this is checked before the function
            // is looked up.
            IDtmDocumentation documentation =
                Fdt12XDtmObject as 
                    IDtmDocumentation 
                ;
            if (documentation == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this, 
                    DtmId, 
                    DtmContainerResources
                        .DtmFunctionNotSupportedExceptionGetDocumentationXml
                    );
            }
            // Documentation permission depends on the element name: for one name the attribute
            // must be present and true, so absent means false; for the other name an absent
            // attribute means true. Any other element name leaves it false.
            bool isDocumentable = false;
            XmlElement functionElement = null;
            try
            {
                // Any exception from the lookup or from parsing the attribute is logged and
                // swallowed; functionElement then stays null if the lookup itself failed.
                functionElement = ExtractFunctionFromFunctionsXml(
                    functionId
                );
                string elementName = functionElement.Name;
                if (elementName != null)
                {
                    if (elementName == 
                            r.en(-1262258552))
                    {
                        XmlAttribute attribute =
                            functionElement.GetAttributeNode(
                                r.en(-1262258450)
                                );
                        isDocumentable = (attribute != null)
                            && XmlConvert
                                .ToBoolean(
                                    attribute.Value
                                );
                    }
                    else if (elementName == 
                            r.en(-1262258527))
                    {
                        XmlAttribute attribute =
                            functionElement.GetAttributeNode(
                                r.en(-1262258466)
                                );
                        isDocumentable = 
                            attribute == null 
                            || XmlConvert
                                .ToBoolean(
                                    attribute.Value
                                );
                    }
                }
            }
            catch (Exception exception)
            {
                string exceptionMessage = string.Format(
                    CultureInfo.InvariantCulture, 
                    DtmContainerResources
                        .ExceptionGetDocumentationXml, 
                    exception.Message
                    );
                LogEvent(
                    LogEventTypeEnum.Trace,
                    exceptionMessage
                    );
            }

            // Only an element that was found but is not documentable is refused. For example a
            // found element whose attribute holds "yes" fails XmlConvert.ToBoolean, is logged, and
            // ends here with InvalidOperationException; when no element could be read, the request
            // goes on to the builder.
            if (!isDocumentable)
            {
                if (functionElement != null)
                {
                    throw new InvalidOperationException(
                        DtmContainerResources
                            .InvalidOperationExceptionGetDocumentationXml
                        );
                }
            }
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions046
            );
            // The builder receives this proxy and the IDtmDocumentation interface and produces the
            // returned XML for the function id.
            DtmDocumentationBuilder builder =
                new DtmDocumentationBuilder(this);
            return builder.GetDocumentationXml(
                documentation,
                functionId
            );
        }

        /// <summary>
        /// Maps a container to its tracking entry by reference identity and removes that entry; a
        /// container that is not tracked is ignored, while null throws ArgumentNullException.
        /// </summary>
        internal void RemoveUserInterfaceContainerFromList(
            DtmGuiContainerBase container
            )
        {
            if (container == null)
            {
                throw new ArgumentNullException(
                    r.en(-1262267764)
                    );
            }
            TrackedGuiContainer tracked = 
                GetTrackedGuiContainerFromGuiContainer(
                container
                );
            if (tracked != null)
            {
                RemoveUserInterfaceContainerFromList(
                    tracked
                    );
            }
        }
        #endregion

        #region Constants, Fields

        #endregion

        #region Structs, Enums

        #endregion

        #region Plumbing

        /// <summary>
        /// With disposing true, a pending UI close timer is released and the field cleared, so the
        /// timer callback's own null check finds nothing left to dispose.
        /// </summary>
        protected override void Dispose(
            bool disposing
            )
        {
            if (disposing && 
                _dtmUiCloseTimer != null)
            {
                _dtmUiCloseTimer.Dispose();
                _dtmUiCloseTimer = null;
            }
        }

        #endregion

        protected override void BeforeStateTransitionFromRunningToConfigured()
        {
            // Discarding the cache here means the next GetDtmFunctions call with useCache asks the
            // DTM again after it leaves the running state.
            ClearCachedFunctions();
        }

        #region DtmFunctionsPerform         operating functions of the DTM

        protected string GetDtmFunctions(
            bool useCache
            )
        {
            // States below Opened are refused. The exception carries the externally visible state
            // and is marked as a causal problem before it is thrown.
            if (DtmState <
                DtmStateCode.Opened)
            {
                var exception = new InvalidDTMStateException(
                    this,
                    DtmId,
                    ExternalDtmState,
                    DtmContainerResources
                        .DTMFunctions056
                );
                exception.IsCausalProblem = true;
                throw exception;
            }
            // With useCache, a non-empty cache is returned without calling the DTM; an empty cache
            // or useCache false leads to a fresh query.
            if (useCache &&
                !string.IsNullOrEmpty(
                    _dtmFunctionsXmlString
                    ))
            {
                LogEvent(
                    LogEventTypeEnum
                        .OperationFromCache,
                    DtmContainerResources
                        .DTMFunctions001
                );

                return _dtmFunctionsXmlString;
            }
            // The request XML carries the operation phase valid for the device's FDT version and
            // is checked by ValidateXmlData before it is sent.
            string operationPhaseXml =
                Runtime.Utilities.Fdt1.XmlFunctions
                .CreateFdtOperationPhaseXml(
                    UserInformation
                            .GetValidOperationPhase(
                                DtmData.DeviceTypeInfo
                                    .SupportedFDTVersion
                                ) 
                            );
            XmlNamespaceManager namespaceManager;
            ValidateXmlData(
                operationPhaseXml,
                out namespaceManager
                );
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions039
                );
            string functionsXml = Fdt12XDtmObject
                .GetFunctions(operationPhaseXml);
            try
            {
                // Validation is skipped when the DTM returns exactly the cached string, because
                // that text was accepted on an earlier call.
                if (!functionsXml
                    .Equals(
                        _dtmFunctionsXmlString
                        ))
                {
                    ValidateXmlData(
                        functionsXml,
                        out namespaceManager
                    );
                }
            }
            catch (XmlException exception)
            {
                // Only XmlException is converted to InvalidXMLException; other exceptions from
                // ValidateXmlData propagate unchanged and leave the cache as it was.
                throw new InvalidXMLException(
                    this,
                    DtmContainerResources
                        .DTMFunctions057,
                    exception
                );
            }
            // The cache is refreshed on every successful query, even when useCache is false.
            _dtmFunctionsXmlString = functionsXml;


            return _dtmFunctionsXmlString;
        }

        /// <summary>
        /// Opens a device-level UI for a function: it focuses an existing instance, starts an
        /// application container when no ActiveX ProgID is available, or hosts an ActiveX control
        /// in a dialog or window. It returns false only when the environment hands back no window;
        /// other failures throw.
        /// </summary>
        protected virtual bool OpenDtmUserInterface(
            string functionId,
            XmlElement functionElement,
            bool isDialog,
            bool containerOption,
            string containerData
            )
        {
            string functionXml = functionElement == null 
                ? string.Empty 
                : functionElement.OuterXml;
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions002,
                functionXml
            );
            string name = string.Empty;
            string functionArgument = string.Empty;
            // Unlike StartChannelActiveX, the option flag starts true here; the difference shows
            // only when functionElement is null, since otherwise the element name decides it
            // below.
            bool optionFlag = true;
            bool isIndividualName = false;
            // A new instance is opened unless the options element explicitly sets the instance
            // attribute to false.
            bool openNewInstance = true;
            if (functionElement != null)
            {
                XmlNamespaceManager namespaceManager =
                    new XmlNamespaceManager(
                        functionElement.OwnerDocument.NameTable
                    );
                namespaceManager.AddNamespace(
                    r.en(-1262256192),
                    r.en(-1262267621)
                );
                namespaceManager.AddNamespace(
                    r.en(-1262259356),
                    r.en(-1262259569)
                );
                namespaceManager.AddNamespace(
                    r.en(-1262259659),
                    r.en(-1262259531)
                );
                XmlElement argumentElement =
                    (XmlElement)
                        functionElement.SelectSingleNode(
                            r.en(-1262267540),
                            namespaceManager
                            );
                if (argumentElement != null)
                {
                    XmlAttribute argumentAttribute =
                        argumentElement.GetAttributeNode(
                            r.en(-1262258626)
                        );
                    if (argumentAttribute != null)
                    {
                        functionArgument = argumentAttribute.Value;
                    }
                }
                bool matchesElementName = string.Equals(
                    functionElement.Name,
                    r.en(-1262258527)
                    );
                XmlAttribute optionAttribute =
                    functionElement.GetAttributeNode(
                        matchesElementName
                        ? r.en(-1262267578)
                        : r.en(-1262267562)
                        );
                // The flag starts from the element name test and is overridden by the chosen
                // attribute when present, as in StartChannelActiveX.
                optionFlag = matchesElementName;
                if (optionAttribute != null)
                {
                    optionFlag = XmlConvert.ToBoolean(optionAttribute.Value);
                }
                name = GetDefaultName(
                    functionElement,
                    namespaceManager,
                    out isIndividualName
                );
                // A missing options element, or one without the instance attribute, keeps
                // openNewInstance true.
                XmlElement optionsElement =
                    functionElement.SelectSingleNode(
                        r.en(-1262267769),
                        namespaceManager
                        ) as XmlElement;
                if (optionsElement != null)
                {
                    XmlAttribute instanceAttribute =
                        optionsElement.GetAttributeNode(
                            r.en(-1262258404)
                        );
                    if (instanceAttribute != null)
                    {
                        openNewInstance = XmlConvert
                            .ToBoolean(
                                instanceAttribute.Value
                            );
                    }
                }
            }
            // Reuse is keyed by function id: the first tracked container registered for this id
            // gets focus and no UI is created. For example a second request for the same function
            // with the instance attribute false just focuses the first UI and returns true.
            if (!openNewInstance)
            {
                TrackedGuiContainer existing =
                    GetTrackedGuiContainerByFunctionId(
                        functionId
                );
                if (existing != null)
                {
                    existing.Container.RequestFocus();
                    return true;
                }
            }
            string functionCallXml =
                Runtime.Utilities.Fdt1.XmlFunctions
                .CreateFunctionCallXml(
                    functionId,
                    functionArgument,
                    UserInformation
                        .GetValidOperationPhase(
                            DtmData.DeviceTypeInfo
                                .SupportedFDTVersion
                        )
                );
            XmlNamespaceManager callNamespaceManager;
            ValidateXmlData(
                functionCallXml,
                out callNamespaceManager
            );
            // An empty ProgID after this block selects the application path. A DTM without
            // IDtmActiveXInformation, or one whose GetActiveXProgId throws, also ends up there,
            // because that failure is only logged.
            string progId = string.Empty;
            var activeXInformation = Fdt12XDtmObject
                as IDtmActiveXInformation;
            if (activeXInformation != null)
            {
                LogEvent(
                    LogEventTypeEnum.Debug,
                    DtmContainerResources
                        .DTMFunctions041
                );
                try
                {
                    progId =
                        activeXInformation.GetActiveXProgId(
                            functionCallXml
                    );
                    string message = string.Format(
                        CultureInfo.InvariantCulture,
                        DtmContainerResources
                            .DTMFunctions040,
                        progId
                    );
                    LogEvent(
                        LogEventTypeEnum.Debug,
                        message
                    );
                }
                catch ( Exception exception )
                {
                    LogEvent(
                        LogEventTypeEnum.Exception,
                        DtmContainerResources
                            .DTMFunctions042,
                        exception.Message
                    );
                }
            }
            if (string.IsNullOrEmpty(progId))
            {
                // The DTM must then implement IDtmApplication; without it the FDT 1.00 COM
                // component is checked first and then the function is reported as not supported.
                IDtmApplication application = Fdt12XDtmObject
                    as IDtmApplication;
                if (application == null)
                {
                    ComEnvironmentValidator
                        .ValidateFdt100Component();
                    throw new DTMFunctionNotSupportedException(
                        this,
                        DtmId,
                        DtmContainerResources
                            .DTMFunctions012
                    );
                }
                LogEvent(
                    LogEventTypeEnum.Trace,
                    DtmContainerResources
                        .DTMFunctions055
                );
                // The application container gets no window or ProgID; it is registered, then
                // started with the call XML and UI name, and disposed and unregistered if starting
                // throws.
                DtmApplicationContainer applicationContainer =
                    new DtmApplicationContainer(
                        this,
                        Fdt12XDtmObject,
                        DtmData.DeviceTypeInfo,
                        _dtmCloseUiRequestTimeout
                    );
                AddGuiContainer(
                    functionId,
                    applicationContainer
                );
                try
                {
                    applicationContainer.StartDtmApplication(
                        functionCallXml,
                        name
                    );
                }
                catch (Exception)
                {
                    applicationContainer.Dispose();
                    RemoveUserInterfaceContainerFromList(
                        applicationContainer
                        );
                    throw;
                }
                return true;
            }
            // Environment and GUI are checked only on the ActiveX path, after the application path
            // has returned.
            if (Environment == null)
            {
                throw new RuntimeFrameException(
                    this,
                    DtmContainerResources
                        .DTMFunctions005
                );
            }
            IEnvironmentGui environmentGui = Environment
                .EnvironmentGui;
            if (environmentGui == null)
            {
                throw new RuntimeFrameException(
                    this,
                    DtmContainerResources
                        .DTMFunctions033
                );
            }
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions054
            );

            // No channel is passed for a device-level UI, unlike StartChannelActiveX.
            DtmActiveXContainer activeXContainer =
                new DtmActiveXContainer(
                    this,
                    Fdt12XDtmObject,
                    DtmData.DeviceTypeInfo,
                    _dtmCloseUiRequestTimeout,
                    containerOption,
                    containerData,
                    null
                );
            AddGuiContainer(
                functionId,
                activeXContainer
            );
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions043
            );
            IEnvironmentWindow window;
            if (isDialog)
            {
                window = environmentGui
                    .OpenDialog(
                        DtmId,
                        name,
                        isIndividualName,
                        optionFlag,
                        activeXContainer
                    );
            }
            else
            {
                // For windows, the function is compared with the DTM's default public and private
                // function ids taken from the cached functions XML. The setting read here is
                // passed to GetDefaultFunctionId and logged when it is on.
                bool defaultFunctionOption = Settings.GetSetting(
                    r.en(-1262263410),
                    false
                    );
                if (defaultFunctionOption)
                {
                    LogEvent(
                        LogEventTypeEnum.Trace,
                        r.en(-1262263502)
                        );
                }
                string functionsXml = GetDtmFunctions(
                    true
                    );
                string publicFuncId =
                    Runtime.Utilities.Fdt1.XmlFunctions
                    .GetDefaultFunctionId(
                        functionsXml,
                        false,
                        defaultFunctionOption
                        );
                string privateFuncId =
                    Runtime.Utilities.Fdt1.XmlFunctions
                    .GetDefaultFunctionId(
                        functionsXml,
                        true,
                        defaultFunctionOption
                        );
                // For example, if the public default id equals functionId and the private one does
                // not, the window opens with isPublicDefault true and isPrivateDefault false.
                bool isPublicDefault =
                    publicFuncId == functionId;
                bool isPrivateDefault =
                    privateFuncId == functionId;
                window = environmentGui
                    .OpenWindow(
                        DtmId,
                        name,
                        functionId,
                        isPublicDefault,
                        isPrivateDefault,
                        isIndividualName,
                        optionFlag,
                        activeXContainer
                    );
            }
            // A null window means the environment did not open one. HasLoaded is cleared first, so
            // the removal below does not raise OnDtmUiClosed for a UI that never appeared, and
            // false is returned.
            if (window == null)
            {
                TrackedGuiContainer tracked
                    = GetTrackedGuiContainerFromGuiContainer(
                        activeXContainer
                );
                if (tracked != null)
                {
                    tracked.HasLoaded = false;
                }
                RemoveUserInterfaceContainerFromList(
                    activeXContainer
                );
                return false;
            }
            // Same two-level cleanup as StartChannelActiveX: a start failure closes the window,
            // then any failure disposes and unregisters the container and rethrows.
            try
            {
                try
                {
                    activeXContainer.StartActiveXControl(
                        progId,
                        functionCallXml,
                        window,
                        optionFlag
                    );
                }
                catch (Exception)
                {
                    window.CloseWindow();
                    throw;
                }
                if (isDialog)
                {
                    activeXContainer.ShowModal();
                }
            }
            catch (Exception)
            {
                activeXContainer.Dispose();
                RemoveUserInterfaceContainerFromList(activeXContainer);
                throw;
            }


            return true;
        }

        /// <summary>
        /// Sends an asynchronous function invocation to the DTM; completion arrives later through
        /// OnInvokedFunctionFinished and is matched by the GUID stored in _invokeId.
        /// </summary>
        protected void InvokeDtmFunction(
            string functionId,
            XmlElement functionElement
            )
        {
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions003
                );
            // functionElement is used without a null check, so callers must pass an element.
            XmlNamespaceManager namespaceManager =
                new XmlNamespaceManager(
                    functionElement.OwnerDocument.NameTable
                    );
            namespaceManager.AddNamespace(
                r.en(-1262259659),
                r.en(-1262259531)
                );
            XmlNode argumentNode = functionElement.SelectSingleNode(
                r.en(-1262267663),
                namespaceManager
                );
            string functionCallXml;
            // A missing argument node gives an empty argument in the function call XML.
            string functionArgument = argumentNode != null
                ? argumentNode.Value
                : string.Empty;
            OperationPhaseEnum operationPhase =
                UserInformation
                    .GetValidOperationPhase(
                        DtmData.DeviceTypeInfo
                            .SupportedFDTVersion
                        );
            functionCallXml =
                Runtime.Utilities.Fdt1.XmlFunctions
                .CreateFunctionCallXml(
                    functionId,
                    functionArgument,
                    operationPhase
                    );
            XmlNamespaceManager callNamespaceManager;
            ValidateXmlData(
                functionCallXml,
                out callNamespaceManager
                );
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions006
            );
            // State is set before the call because the DTM may finish inside
            // InvokeFunctionRequest; OnInvokedFunctionFinished then clears _dtmFunctionInProgress,
            // and the final check avoids marking the DTM busy for a call that has already
            // finished.
            _dtmFunctionInProgress = true;
            _invokedFunctionId = functionId;
            // A fresh GUID per invocation, so a finish callback carrying an earlier invocation's
            // id does not raise the finished event for this one.
            _invokeId = Guid.NewGuid()
                .ToString();
            bool requestAccepted;
            try
            {
                OnDtmProgressOperationStarted();
                requestAccepted = Fdt12XDtmObject
                    .InvokeFunctionRequest(
                        _invokeId,
                        functionCallXml
                        );
            }
            catch (Exception exception)
            {
                // Both failure paths undo progress and the in-progress flag before throwing; a
                // thrown call is wrapped with the original as inner exception, a refused one is
                // not.
                OnDtmProgressOperationStopped();
                _dtmFunctionInProgress = false;
                throw new DTMException(
                    this,
                    DtmId,
                    DtmContainerResources
                        .DTMFunctions008,
                    exception
                );
            }
            if (!requestAccepted)
            {
                OnDtmProgressOperationStopped();
                _dtmFunctionInProgress = false;
                throw new DTMException(
                    this,
                    DtmId,
                    DtmContainerResources
                        .DTMFunctions007
                );
            }
            // Still true means no finish callback arrived during the request, so the DTM is marked
            // busy until OnInvokedFunctionFinished clears it.
            if (_dtmFunctionInProgress)
            {
                SetDtmBusyState(true);
            }
        }


        protected void OpenDtmDocument(
            string documentPath,
            XmlElement functionElement
            )
        {
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions004,
                functionElement.OuterXml
            );
            // A path of the form file;arguments is split at the first semicolon only. For example
            // "C:\doc.pdf;page=2;x" gives the file "C:\doc.pdf" and the arguments "page=2;x"; the
            // arguments appear in the error message when starting fails.
            string filePath = documentPath;
            string[] array;
            string arguments = string.Empty;
            if (documentPath.IndexOf(';') >= 0)
            {
                array = documentPath.Split(
                    new[]
                    {
                        ';'
                    },
                    2
                    );
                filePath = array[0];
                if (array.Length > 1)
                {
                    arguments = array[1];
                }
            }
            // http and https addresses are passed to the shell as they are; file URIs are turned
            // into local paths, and anything else is treated as a path. Prefixes are matched
            // case-insensitively including the scheme delimiter.
            bool @isURI = filePath
                .StartsWith(
                    $"{Uri.UriSchemeHttp}{Uri.SchemeDelimiter}",
                    StringComparison
                        .OrdinalIgnoreCase
                    );
            char firstChar;
            char secondChar;
            bool @isHTTPS = filePath
                .StartsWith(
                    $"{Uri.UriSchemeHttps}{Uri.SchemeDelimiter}",
                    StringComparison
                        .OrdinalIgnoreCase
                    );
            bool @isFILE = filePath
                .StartsWith(
                    $"{Uri.UriSchemeFile}{Uri.SchemeDelimiter}",
                    StringComparison
                        .OrdinalIgnoreCase
                    );
            if (!@isURI && 
                !@isHTTPS)
            {
                if (@isFILE)
                {
                    try
                    {
                        // Uri.LocalPath unescapes the URI and converts it to a local path; a
                        // string that is not a valid URI throws UriFormatException, which is
                        // wrapped below.
                        filePath = new Uri(
                            filePath
                            ).LocalPath;
                        // When the path has more than two characters and starts with exactly one
                        // separator, that separator is doubled. For example "/share/doc.pdf"
                        // becomes "//share/doc.pdf" and, after the replacement below on Windows,
                        // the UNC-style "\\share\doc.pdf".
                        if (filePath.Length > 2)
                        {
                            firstChar = filePath[0];
                            secondChar = filePath[1];
                            if (firstChar == Path
                                    .DirectorySeparatorChar ||
                                firstChar == Path
                                    .AltDirectorySeparatorChar)
                            {
                                if (secondChar != Path
                                        .DirectorySeparatorChar &&
                                    secondChar != Path
                                        .AltDirectorySeparatorChar)
                                {
                                    filePath =
                                        firstChar.ToString() +
                                        filePath;
                                }
                            }
                        }
                        // Alternate separators are turned into the platform's primary one.
                        filePath = filePath
                            .Replace(
                                Path
                                .AltDirectorySeparatorChar,
                                Path
                                .DirectorySeparatorChar
                            );
                    }
                    catch (Exception exception)
                    {
                        string message = string.Format(
                            CultureInfo.InvariantCulture,
                            DtmContainerResources
                                .DTMFunctions010,
                            filePath
                        );
                        throw new DTMException(
                            this, 
                            DtmId, 
                            message,
                            exception
                        );
                    }
                }
                // The existence check covers converted file URIs and plain paths alike; a missing
                // file throws DTMException with the path in its message.
                if (!File.Exists(filePath))
                {
                    string message = string.Format(
                        CultureInfo.InvariantCulture,
                        DtmContainerResources
                            .DTMFunctions010,
                        filePath
                        );
                    throw new DTMException(
                        this, 
                        DtmId, 
                        message
                    );
                }
            }
            try
            {
                // UseShellExecute lets the shell choose the handler from the file type or URL
                // scheme; any start failure is wrapped in DTMException with path and arguments in
                // the message.
                var startInfo = new ProcessStartInfo(
                    filePath
                    )
                {
                    UseShellExecute = true
                };
                StartChildProcess(startInfo);
            }
            catch (Exception exception)
            {
                string message = string.Format(
                    CultureInfo.InvariantCulture,
                    DtmContainerResources
                        .DTMFunctions009,
                    filePath,
                    arguments
                );
                throw new DTMException(
                    this,
                    DtmId,
                    message,
                    exception
                );
            }
        }

        /// <summary>
        /// Closes all opened user interfaces owned by the DTM.
        /// </summary>
        /// <param name="forceClose">Specifies whether for the DTM,
        /// which is recognized by <see cref="DtmProxyBase.DtmId"/>,
        /// all opened user interfaces must be closed, even working user interfaces.</param>
        /// <param name="skipSessionInterrupting"><c>True</c> to skip session interrupting user interfaces, <c>false</c> otherwise.</param>
        protected virtual void CloseAllOpenedUserInterfaces(
            bool forceClose,
            bool skipSessionInterrupting
            )
        {
            // Works on a copy of the container list, so containers that unregister themselves
            // while closing do not disturb the loop.
            ReadOnlyCollection<DtmGuiContainerBase> containers = GetGuiContainers();
            if (containers.Count > 0)
            {
                LogEvent(
                    LogEventTypeEnum.Trace,
                    DtmContainerResources
                        .DTMFunctions044
                );
            }
            foreach (DtmGuiContainerBase container in containers)
            {
                // Null and disposed entries are skipped. ActiveX containers get a close request
                // with both flags; application containers get only the force flag.
                if (container != null &&
                    !container.IsDisposed)
                {
                    try
                    {
                        DtmActiveXContainer activeXContainer =
                            container as DtmActiveXContainer;
                        if (activeXContainer != null)
                        {
                            activeXContainer.CloseRequest(forceClose, skipSessionInterrupting);
                        }
                        DtmApplicationContainer applicationContainer =
                            container as DtmApplicationContainer;
                        if (applicationContainer != null)
                        {
                            applicationContainer.ExitApplication(forceClose);
                        }
                    }
                    catch (DTMActiveXDisposeException)
                    {
                        // DTMActiveXDisposeException is rethrown unchanged; any exception stops
                        // the loop, leaving later containers open.
                        throw;
                    }
                }
            }
        }


        protected void UploadParameterRequest()
        {
            // Cleared first, so IsUploadOrDownloadActive reads false if the interface check below
            // throws.
            SetUploadDownloadActiveFlag(false);
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions016
            );
            IDtmOnlineParameter onlineParameter =
                Fdt12XDtmObject as
                    IDtmOnlineParameter
                ;
            if (onlineParameter == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this,
                    DtmId,
                    DtmContainerResources
                        .DTMFunctions013
                );
            }
            // Set before the request so a finish callback arriving inside UploadRequest can clear
            // it; the check at the end then skips marking the DTM busy.
            SetUploadDownloadActiveFlag(true);

            // A new GUID per request; CancelOperationRequest cancels with this same id.
            _requestId = Guid.NewGuid()
                .ToString();
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions047
            );
            // The outer handler resets the request id and active flag for every failure, including
            // the wrapped DTM exception and a refused request, then rethrows it.
            try
            {
                bool requestAccepted = false;
                try
                {
                    OnDtmProgressOperationStarted();
                    requestAccepted = onlineParameter.UploadRequest(
                        _requestId,
                        r.en(-1262263404)
                    );
                }
                catch (Exception exception)
                {
                    // Progress is stopped before the DTM's exception is wrapped in
                    // DTMUploadParameterException with the original as inner exception.
                    OnDtmProgressOperationStopped();
                    throw new DTMUploadParameterException(
                        this,
                        DtmId,
                        DtmContainerResources
                            .DTMFunctions014,
                        exception
                    );
                }
                if (!requestAccepted)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMUploadParameterException(
                        this,
                        DtmId,
                        DtmContainerResources
                            .UploadRequestReturnedFalse
                    );
                }
                // Still active means no finish callback came during the request, so the DTM is
                // marked busy until OnUploadFinished or CancelOperationRequest clears it.
                if (IsUploadOrDownloadActive)
                {
                    SetDtmBusyState(true);
                }
            }
            catch (Exception)
            {
                _requestId = string.Empty;
                SetUploadDownloadActiveFlag(false);
                throw;
            }
        }


        protected void DownloadParameterRequest()
        {
            // Same sequence as UploadParameterRequest, using DownloadRequest and download-specific
            // exceptions; the flag is cleared first so a failed interface check leaves it false.
            SetUploadDownloadActiveFlag(false);
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions017
            );
            IDtmOnlineParameter onlineParameter =
                Fdt12XDtmObject as
                    IDtmOnlineParameter
                ;
            if (onlineParameter == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this,
                    DtmId,
                    DtmContainerResources
                        .DTMFunctions013
                );
            }
            // Set before sending so a finish callback inside DownloadRequest clears it and the
            // busy state is then not set.
            SetUploadDownloadActiveFlag(true);

            _requestId = Guid.NewGuid()
                .ToString();
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions048
            );
            try
            {
                bool requestAccepted;
                try
                {
                    OnDtmProgressOperationStarted();
                    requestAccepted = onlineParameter.DownloadRequest(
                        _requestId,
                        r.en(-1262263404)
                    );
                }
                catch (Exception exception)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMDownloadParameterException(
                        this,
                        DtmId,
                        DtmContainerResources
                            .DTMFunctions015,
                        exception
                    );
                }
                if (!requestAccepted)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMDownloadParameterException(
                        this,
                        DtmId,
                        DtmContainerResources
                            .DownloadRequestReturnedFalse
                    );
                }
                // A download still active after the call marks the DTM busy until
                // OnDownloadFinished or a cancel clears it.
                if (IsUploadOrDownloadActive)
                {
                    SetDtmBusyState(true);
                }
            }
            catch (Exception)
            {
                _requestId = string.Empty;
                SetUploadDownloadActiveFlag(false);
                throw;
            }
        }


        /// <summary>
        /// Cancels with the stored _requestId, which is empty when no request is active. A refusal
        /// returns false and leaves all state as it is; an acceptance resets flag, id, busy state
        /// and progress at once, without waiting for a finish callback.
        /// </summary>
        protected bool CancelOperationRequest()
        {
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions018
            );
            IDtmOnlineParameter onlineParameter =
                Fdt12XDtmObject as
                    IDtmOnlineParameter
                ;
            if (onlineParameter == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this,
                    DtmId,
                    DtmContainerResources
                        .DTMFunctions013
                );
            }
            LogEvent(
                LogEventTypeEnum.Debug,
                DtmContainerResources
                    .DTMFunctions049
            );
            if (!onlineParameter.CancelAction(_requestId))
            {
                LogEvent(
                    LogEventTypeEnum.Trace,
                    DtmContainerResources
                        .DTMFunctions020
                );

                return false;
            }
            LogEvent(
                LogEventTypeEnum.Trace,
                DtmContainerResources
                    .DTMFunctions019
            );
            SetUploadDownloadActiveFlag(false);
            _requestId = string.Empty;
            SetDtmBusyState(false);
            OnDtmProgressOperationStopped();


            return true;
        }


        protected void RaiseDtmUploadFinishedEvent(
            string invokeId,
            bool success
            )
        {
            // The event is posted to the synchronization context only when the setting is on and a
            // context is registered; otherwise it is raised directly on the calling thread.
            bool raiseEventsSynchronized = 
                Settings.GetSetting(
                r.en(-1262267856),
                false
                    );
            ISynchronizationContext synchronizationContext =
                IocContainer
                    .Resolve<ISynchronizationContext>()
                ;
            if (raiseEventsSynchronized &&
                synchronizationContext != null)
            {
                // Post queues the call, so subscribers may run after this method has returned;
                // success is captured by the lambda.
                synchronizationContext.Post(
                    () => _dtmContainerEvents
                        .OnDtmUploadFinished(
                            this,
                            DtmId,
                            success
                            )
                    );

                return;
            }
            _dtmContainerEvents.OnDtmUploadFinished(
                this,
                DtmId,
                success
            );
        }


        protected void RaiseDtmDownloadFinishedEvent(
            string invokeId,
            bool success
            )
        {
            // Same rule as the upload event: posted through the synchronization context when the
            // setting is on and a context exists, raised directly otherwise.
            bool raiseEventsSynchronized =
                Settings.GetSetting(
                r.en(-1262267856),
                false
                    );
            ISynchronizationContext synchronizationContext =
                IocContainer
                    .Resolve<ISynchronizationContext>()
                ;
            if (raiseEventsSynchronized &&
                synchronizationContext != null)
            {
                synchronizationContext.Post(
                    () => _dtmContainerEvents
                        .OnDtmDownloadFinished(
                            this,
                            DtmId,
                            success
                            )
                    );

                return;
            }
            _dtmContainerEvents.OnDtmDownloadFinished(
                this,
                DtmId,
                success
            );
        }


        protected virtual void RaiseDtmFunctionFinishedEvent(
            string functionId,
            bool success,
            FunctionResult functionResult
            )
        {
            // The setting and context are read on every call, so a changed setting takes effect
            // for the next event.
            bool raiseEventsSynchronized =
                Settings.GetSetting(
                r.en(-1262267856),
                false
                    );
            ISynchronizationContext synchronizationContext =
                IocContainer
                    .Resolve<ISynchronizationContext>()
                ;
            if (raiseEventsSynchronized &&
                synchronizationContext != null)
            {
                // functionId, success and functionResult are captured by the lambda, so the posted
                // call sees the values passed here even after the invocation fields change.
                synchronizationContext.Post(
                    () => _dtmContainerEvents
                        .OnDtmFunctionFinished(
                            this,
                            DtmId,
                            functionId,
                            success,
                            functionResult
                            )
                    );

                return;
            }
            _dtmContainerEvents.OnDtmFunctionFinished(
                this,
                DtmId,
                functionId,
                success,
                functionResult
            );
        }

        /// <summary>
        /// Parses function call XML and returns the value of the node selected by XPath, or null
        /// when the node is absent; malformed XML throws from ValidateXmlData instead. Callers
        /// treat null as a request that cannot be served and return false.
        /// </summary>
        protected string ExtractFunctionIdFromFunctionCall(
            string functionCallXml
    )
        {
            XmlNamespaceManager namespaceManager;
            XmlDocument doc = ValidateXmlData(functionCallXml, out namespaceManager);
            namespaceManager.AddNamespace(
                r.en(-1262256192),
                r.en(-1262267621)
                );
            namespaceManager.AddNamespace(
                r.en(-1262267803),
                r.en(-1262259569)
                );
            var node = doc.SelectSingleNode(
                r.en(-1262267820),
                namespaceManager
                );
            if (node == null)
            {
                return null;
            }
            return node.Value;
        }

        /// <summary>
        /// Leaves the cache empty, so the next GetDtmFunctions call queries the DTM whatever
        /// useCache says.
        /// </summary>
        protected void ClearCachedFunctions()
        {
            _dtmFunctionsXmlString = string.Empty;
        }

        #endregion

        #region Helper methods

        /// <summary>
        /// Extracts the name to be used for this user interface.
        /// </summary>
        /// <param name="element">The xmlElement in which to search
        /// for the name.</param>
        /// <param name="namespaceManager">The nameSpaceManager to use for
        /// path search.</param>
        /// <param name="isIndividualName">Determines whether the Name
        /// was extracted from the IndivualName or from
        /// the DefaultName of the DescriptiveName.</param>
        /// <returns>The name to use or string empty if no name was
        /// found.</returns>
        private static string GetDefaultName(
            XmlElement element,
            XmlNamespaceManager namespaceManager,
            out bool isIndividualName
            )
        {
            // Order of preference: an individual name node, returned even when its value is empty;
            // then the first attribute if it is non-empty; then the second attribute as it is;
            // otherwise an empty string. For example, no node, an empty first attribute and a
            // second attribute "Pump" return "Pump" with isIndividualName false.
            XmlNode node = element
                .SelectSingleNode(
                    r.en(-1262267663),
                    namespaceManager
                    );
            if (node != null)
            {
                string value = node
                    .Value;
                // isIndividualName is true only on this branch; every later return reports false.
                isIndividualName = true;

                return value;
            }
            isIndividualName = false;
            XmlAttribute node2 =
                element.GetAttributeNode(
                    r.en(-1262258238)
                    );
            XmlAttribute node3;
            if (node2 != null)
            {
                string value2 = node2.Value;
                if (!string.IsNullOrEmpty(value2))
                {
                    return value2;
                }
            }
            node3 = element.GetAttributeNode(
                r.en(-1262258343)
                );
            if (node3 != null)
            {
                return node3.Value;
            }

            return string.Empty;
        }

        /// <summary>
        /// Extracts the function node of the function from the
        /// _dtmFunctionsXmlString which has the given id.
        /// </summary>
        /// <param name="funcId">The function id to find.</param>
        /// <returns>The XmlElement if the function was found or null if not.</returns>
        private XmlElement GetFunctionFromFunctionsXmlString(
            string funcId
            )
        {
            // Every exception from the lookup is swallowed and turned into null, so callers get a
            // null element and fall back to their default name, argument and flags.
            try
            {
                return ExtractFunctionFromFunctionsXml(
                    funcId
            );
            }
            catch
            {
            }
            return null;
        }

        /// <summary>
        /// Passes the FDT open request to OpenDtmUserInterface with the container option off and no
        /// container data; a call XML without a function id returns false before anything is
        /// opened.
        /// </summary>
        private bool RequestOpenActiveXControlUi(string funcCallXml, bool dlg)
        {
            string funcId = ExtractFunctionIdFromFunctionCall(
                funcCallXml);
            if (funcId == null)
            {
                return false;
            }
            XmlElement function = GetFunctionFromFunctionsXmlString(
                funcId
                );
            return OpenDtmUserInterface(
                funcId, function, dlg, false, string.Empty);
        }


        /// <summary>
        /// Scans a copy of the containers for ActiveX containers whose InvokeId matches
        /// case-insensitively. A match returns false when no control is loaded or the container
        /// declines the close request; otherwise the close is scheduled on a one-shot timer and the
        /// scan continues. True is returned when no match refuses.
        /// </summary>
        private bool RequestCloseActiveXControlUi(
            string as_position)
        {
            ReadOnlyCollection<DtmGuiContainerBase> guiContainers =
                GetGuiContainers();
            foreach (var item in guiContainers)
            {
                var activeXControl_tagInfo = item as
                    DtmActiveXContainer;
                if (activeXControl_tagInfo != null && 
                    string.Compare(
                        item.InvokeId,
                        as_position,
                        StringComparison.OrdinalIgnoreCase
                        ) == 0)
                {
                    if (!activeXControl_tagInfo.HasActiveXControl)
                    {

                        return false;
                    }
                    if (!activeXControl_tagInfo.OnDtmCloseRequest())
                    {

                        return false;
                    }
                    // The timer callback first disposes the timer, then issues CloseRequest on the
                    // container, posting it to the synchronization context when the timer thread
                    // lacks access to it.
                    TimerCallback timerCallback = state =>
                    {
                        if (_dtmUiCloseTimer != null)
                        {
                            _dtmUiCloseTimer.Dispose();
                            _dtmUiCloseTimer = null;
                        }
                        // The timer state is the matched container, which must implement
                        // IEnvironmentWindowCallbackFdt1 for this cast.
                        var windowCallback = 
                            (IEnvironmentWindowCallbackFdt1)state;
                        try
                        {
                            ISynchronizationContext synchronizationContext = 
                                IocContainer
                                .Resolve<ISynchronizationContext>();
                            if (synchronizationContext != null)
                            {
                                if (synchronizationContext
                                        .HasAccess
                                        ==
                                    false
                                    )
                                {
                                    synchronizationContext.Post(
                                        () => windowCallback
                                            .CloseRequest(
                                                false,
                                                true
                                            )
                                        );

                                    return;
                                }
                            }
                            windowCallback.CloseRequest(
                                false,
                                true
                            );
                        }
                        catch
                        {
                            // An exception from the close is logged and not rethrown, since it
                            // would otherwise escape on a thread-pool thread.
                            LogEvent(
                                LogEventTypeEnum
                                    .ExceptionStack,
                                DtmContainerResources
                                    .DTMActiveXContainer016
                                    );
                        }
                    };
                    // Due time 1 ms and period -1 make the timer fire once on a thread-pool
                    // thread, so the close happens after this method has already returned true to
                    // the DTM.
                    _dtmUiCloseTimer =
                        new Timer(timerCallback, activeXControl_tagInfo, 1, -1);
                }
            }

            return true;
        }

        private bool RequestChannelActiveXControlUi(
            string as_dtm_position,
            string as_position,
            bool as_dlg)
        {
            // as_dtm_position holds the channel path and as_position the function call XML, as
            // passed by the channel open overrides.
            string dtmPosition = as_dtm_position;
            string channelPath = as_position;
            string function_id = ExtractFunctionIdFromFunctionCall(
                channelPath);
            if (function_id == null)
            {
                return false;
            }
            try
            {
                string commChannelId_position_value;
                IDTMProxy dtm = null;
                // Part 0 of the channel path is parsed as the GUID of the DTM owning the channel;
                // part 1 is the channel id within that DTM.
                commChannelId_position_value = 
                    Runtime.Utilities.Fdt1.
                        XmlFunctions
                        .RetrievePartFromChannelPath(
                    dtmPosition,
                    0
                );
                // The DTM opened from the container manager's list is disposed in the finally
                // block once StartChannelActiveX returns or throws.
                dtm = ((IDTMListItem)DtmContainerManagerFdt1
                    .GetDtmListItem(
                    GuidConverter.StringToGuid(
                        commChannelId_position_value
                        )
                    )).OpenDTM();
                try
                {
                    string channelContainerInstanceId_position_value =
                        Runtime.Utilities.Fdt1
                        .XmlFunctions
                        .RetrievePartFromChannelPath(
                        dtmPosition,
                        1
                        );
                    IFDT12xCommChannelProxy commChannelFromDevice = 
                        (IFDT12xCommChannelProxy)
                        dtm.GetCommChannelByChannelId(
                            channelContainerInstanceId_position_value
                        );
                    XmlElement function = 
                        GetFunctionFromFunctionsXmlString(
                            function_id
                    );
                    // The channel's FDTChannel object is passed as IFdtChannel;
                    // StartChannelActiveX rejects it when it lacks the ActiveX information
                    // interface.
                    StartChannelActiveX(
                        function_id,
                        function,
                        commChannelFromDevice.FDTChannel 
                            as IFdtChannel,
                        as_dlg,
                        false,
                        string.Empty
                        );

                    return true;
                }
                finally
                {
                    if (dtm != null)
                    {
                        ((IDisposable)dtm).Dispose();
                    }
                }
            }
            catch (Exception exception)
            {
                // Every failure here, such as a bad GUID, a missing list item or an unsupported
                // channel, is logged with the exception and turned into a false result instead of
                // an exception.
                string message = string.Format(
                    CultureInfo.InvariantCulture,
                    DtmContainerResources
                        .DTMFunctions034,
                    r.en(-1262267998),
                    exception.Message
                );
                LogEvent(
                    LogEventTypeEnum.Exception,
                    message,
                    exception
                    );
            }


            return false;
        }

        /// <summary>
        /// Compares with the InstanceId fixed at registration, case-insensitively, under the lock;
        /// the first match wins.
        /// </summary>
        private TrackedGuiContainer GetTrackedGuiContainerByInvokeId(
            string invokeId
            )
        {
            string valToCompare = invokeId;
            lock (_dtmGuiContainersSync)
            {
                return _dtmGuiContainers
                    .FirstOrDefault(
                        tGC =>
                            string.Compare(
                                tGC.InstanceId,
                                valToCompare,
                                StringComparison.OrdinalIgnoreCase
                                ) == 0
                        );
            }
        }

        /// <summary>
        /// Ordinal, case-sensitive match on the function id given at registration; the first
        /// registered match is returned.
        /// </summary>
        private TrackedGuiContainer GetTrackedGuiContainerByFunctionId(
            string functionId
            )
        {
            string valToCompare = functionId;
            lock (_dtmGuiContainersSync)
            {
                return _dtmGuiContainers
                    .FirstOrDefault(
                        tGC =>
                            tGC.FunctionId == valToCompare
                        );
            }
        }

        /// <summary>
        /// Matches by reference identity, so only the exact container instance that was registered
        /// is found.
        /// </summary>
        private TrackedGuiContainer GetTrackedGuiContainerFromGuiContainer(
            DtmGuiContainerBase container
        )
        {
            DtmGuiContainerBase comparand = container;
            lock (_dtmGuiContainersSync)
            {
                return _dtmGuiContainers
                    .FirstOrDefault(
                        tGC => 
                            ReferenceEquals(
                                comparand,
                                tGC.Container
                            )
                        );
            }
        }


        /// <summary>
        /// Returns a copy made under the lock, so callers iterate without holding it and are
        /// unaffected by later adds and removes.
        /// </summary>
        private ReadOnlyCollection<DtmGuiContainerBase> GetGuiContainers()
        {
            lock (_dtmGuiContainersSync)
            {
                return _dtmGuiContainers
                    .Select(
                        trackedUiContainer =>
                            trackedUiContainer.Container
                    ).ToList()
                    .AsReadOnly();
            }
        }

        /// <summary>
        /// The parameter named invokeId is stored as the entry's FunctionId; both callers pass the
        /// function id, which GetTrackedGuiContainerByFunctionId later searches for.
        /// </summary>
        private void AddGuiContainer(
            string invokeId,
            DtmGuiContainerBase container
            )
        {
            if (container == null)
            {
                throw new ArgumentNullException(
                    r.en(-1262268012)
                );
            }
            var trackedUiContainer =
                new TrackedGuiContainer(
                    invokeId,
                    container
                );
            // OnDtmUiOpening runs outside the lock and before the entry is listed, using the
            // instance id computed by TrackedGuiContainer.
            OnDtmUiOpening(
                trackedUiContainer.InstanceId
                );
            lock (_dtmGuiContainersSync)
            {
                // HasLoaded true makes a later removal raise OnDtmUiClosed unless it is cleared
                // first, as OpenDtmUserInterface does when no window opens.
                trackedUiContainer.HasLoaded = true;
                _dtmGuiContainers.Add(
                    trackedUiContainer
                    );
            }
        }

        private void RemoveUserInterfaceContainerFromList(
            TrackedGuiContainer tracked
            )
        {
            if (tracked == null)
            {
                throw new ArgumentNullException(
                    r.en(-1262268017)
                );
            }
            // Removal and the OnDtmUiClosed notification both happen while the lock is held, so
            // the notification runs before another thread can see or change the list.
            lock (_dtmGuiContainersSync)
            {
                _dtmGuiContainers.Remove(
                    tracked
                    );
                if (tracked.HasLoaded)
                {
                    OnDtmUiClosed(
                        tracked.InstanceId
                    );
                }
            }
        }

        #endregion

        /// <summary>
        /// Tracks an opened user interface container of the DTM.
        /// </summary>
        private sealed class TrackedGuiContainer
        {
            /// <summary>
            /// InstanceId is taken once from the container's InvokeId at construction; a null or
            /// empty id is replaced by a new GUID, so every entry has a lookup key for
            /// GetTrackedGuiContainerByInvokeId.
            /// </summary>
            public TrackedGuiContainer(
                string functionId,
                DtmGuiContainerBase container
                )
            {
                Container = container;
                FunctionId = functionId;
                InstanceId = Container.InvokeId;
                if (string.IsNullOrEmpty(InstanceId))
                {
                    InstanceId = Guid.NewGuid().ToString();
                }
            }

            public DtmGuiContainerBase Container { get; private set; }

            public string FunctionId { get; private set; }

            public string InstanceId { get; private set; }

            /// <summary>
            /// Decides whether removal raises OnDtmUiClosed; AddGuiContainer sets it and
            /// OpenDtmUserInterface clears it when the environment returns no window.
            /// </summary>
            public bool HasLoaded { get; set; }
        }
    }
}
