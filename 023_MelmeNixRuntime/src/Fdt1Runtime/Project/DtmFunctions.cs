using System;
using System.Linq;
using System.Xml;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Windows;
using System.IO;
using System.Globalization;
using System.Threading;
using Fdt.Dtm.Functions;
using FunctionId = System.String;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions;
using IFdtDialog = Ralronex.Fdt100.IFdtDialog;
using InvokeId = System.String;
using MelmeNix.Runtime.EventArgs;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Internal;
using Fdt.FrameComponent.Utilities;
using Fdt.Utilities;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// abstract class which defines all supported DTM functions
    /// </summary>
    internal abstract class DtmFunctions : Fdt1DtmStateMachine
    {
        #region private classes

        /// <summary>
        /// OpenUserInterfaceInfo
        /// </summary>
        private class OpenUserInterfaceInfo
        {
            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="functionId">functionId</param>
            /// <param name="guiContainer">
            /// the open user interface
            /// </param>
            public OpenUserInterfaceInfo(
                string functionId,
                DtmGuiContainerBase guiContainer)
            {
                GuiContainer = guiContainer;

                FunctionId = functionId;

                // Takes the container's own invoke id when it has one; otherwise a GUID is
                // generated so every entry has a key for lookup and for the open and closed
                // notifications.
                InvokeId = GuiContainer.InvokeId;

                if (string.IsNullOrEmpty(InvokeId))
                {
                    InvokeId = Guid.NewGuid().ToString();
                }
            }

            #region property

            /// <summary>
            /// the container which is hosting the GUI
            /// </summary>
            public DtmGuiContainerBase GuiContainer { get; private set; }

            /// <summary>
            /// FunctionId of the function 
            /// </summary>
            public string FunctionId { get; private set; }

            /// <summary>
            /// invokeId
            /// </summary>
            public string InvokeId { get; private set; }


            #endregion
        }
        #endregion

        #region public

        /// <summary>
        /// Returns true if a user interface of the DTM is open
        /// </summary>
        public bool HasOpenUserInterfaces { get { return _openUserInterfaces.Count > 0; } }

        #endregion

        #region field
        private readonly int _dtmCloseGuiRequestTimeout;
        private readonly List<OpenUserInterfaceInfo> _openUserInterfaces;
        private readonly object _openUserInterfaceLock;
        private InvokeId _uploadOrDownloadInvokeId;
        /// <summary>
        /// A string that holds the invokeid of the current scan operation.
        /// </summary>
        private InvokeId _scanInvokeId;
        private InvokeId _invokeFunctionRequestInvokeId;
        private FunctionId _invokeFunctionRequestFunctionId;
        private bool _invokingFunction;
        private Timer _closeActiveXControlRequestTimer;
        private string _cachedFunctionXml;
        #endregion

        #region protected

        /// <summary>
        /// Extract the function element with the function id
        /// </summary>
        /// <param name="functionId">
        /// The function id
        /// </param>
        /// <returns>
        /// The function element or null if that function does not exist<br/>
        /// </returns>
        /// <exception cref="InvalidDTMStateException">
        /// Wrong DTM state (must have a state of at least configured) 
        /// </exception>
        /// <exception cref="XmlException">
        /// XML cannot be parsed
        /// </exception>
        protected abstract XmlElement ExtractFunctionFromFunctionsXml(string functionId);

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="baseAspects">
        /// The base aspects passed to the state machine
        /// </param>
        protected DtmFunctions(BaseAspects baseAspects): base(baseAspects)
        {
            _dtmCloseGuiRequestTimeout = Settings.GetDtmCloseUiRequestTimeout();
            _openUserInterfaces = new List<OpenUserInterfaceInfo>();
            _openUserInterfaceLock = new object();

            _invokeFunctionRequestInvokeId = string.Empty;
            _invokeFunctionRequestFunctionId = string.Empty;

            IsScanActive = false;
            _scanInvokeId = string.Empty;

            IsUploadOrDownloadActive = false;
            _uploadOrDownloadInvokeId = string.Empty;

            _cachedFunctionXml = string.Empty;
        }

        /// <summary>
        /// Indicates that the operation is currently active
        /// </summary>
        protected bool IsUploadOrDownloadActive { get; private set; }

        /// <summary>
        /// Indicates that the operation is currently active
        /// </summary>
        protected bool IsScanActive { get; private set; }

        /// <summary>
        /// Indicates whether a user dialog has been opened.
        /// </summary>
        /// <remarks>
        /// This can be used to do special behavior in case the DTM is shut down through 
        /// an user interface
        /// </remarks>
        public bool HasOpenUserDialog { get; private set; }

        #endregion
        #region protected DTM callbacks

        /// <summary>
        /// Callback for application closing and cleanup request
        /// </summary>
        /// <param name="invokeId">
        /// The unique invoke identification of this call
        /// </param>
        public override void OnApplicationClosed(string invokeId)
        {
            // The matching container is notified before it is disposed and unregistered. An
            // unknown invoke id is ignored.
            base.OnApplicationClosed(invokeId);

            OpenUserInterfaceInfo openUserIfo = FindOpenUserInterfaceByInvokeId(invokeId);
            if (openUserIfo == null)
            {
                return;
            }

            openUserIfo.GuiContainer.OnApplicationClosed();

            openUserIfo.GuiContainer.Dispose();
            RemoveOpenUserInterface(openUserIfo);
        }
        /// <summary>
        /// Open a user interface for a dialog which can be handled by the container
        /// </summary>
        /// <param name="systemTag">
        /// The SystemTag which identifies the AggregatedProject from which the request is coming
        /// </param>
        /// <param name="functionCall">
        /// A function call which is used to identify the function which should be executed (XML)
        /// </param>
        /// <returns>
        /// True if the dtm was able to open a Channel specific GUI
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override bool OpenDialogActiveXControlRequest(string systemTag, string functionCall)
        {
            base.OpenDialogActiveXControlRequest(systemTag, functionCall);

            // A request whose system tag belongs to another DTM is forwarded to that DTM's
            // container. When forwarding does not execute, the request is handled here as if it
            // were for this DTM.
            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "OpenDialogActiveXControlRequest", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);

                var operation = Fdt1DtmContainerManager.LoadDtmAndExecute(systemTag,
                    fdt1DtmContainer => fdt1DtmContainer.OpenDialogActiveXControlRequest(systemTag, functionCall));
                if (operation.Executed)
                {
                    return operation.Value;
                }
            }

            return OpenControlRequest(functionCall, true);
        }

        /// <summary>
        /// Open a user interface for a channel which can be handled by the container
        /// </summary>
        /// <param name="channelPath">
        /// identifies the channel
        /// </param>
        /// <param name="functionCall">
        /// A function call which is used to identify the function which should be executed (XML)
        /// </param>
        /// <returns>
        /// True if the dtm was able to open a Channel specific GUI
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override bool OpenChannelActiveXControlRequest(string channelPath, string functionCall)
        {
            base.OpenChannelActiveXControlRequest(channelPath, functionCall);

            return OpenChannelControlRequest(channelPath, functionCall, false);
        }

        /// <summary>
        /// Open a modal user interface for a channel which can be handled by the container
        /// The control is opened modal and upon return has to be closed. So connection needs to be present
        /// during open call.
        /// </summary>
        /// <param name="channelPath">
        /// identifies the channel
        /// </param>
        /// <param name="functionCall">
        /// A function call which is used to identify the function which should be executed (XML)
        /// </param>
        /// <returns>
        /// True if the dtm was able to open a Channel specific GUI
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override bool OpenDialogChannelActiveXControlRequest(string channelPath, string functionCall)
        {
            base.OpenDialogChannelActiveXControlRequest(channelPath, functionCall);

            return OpenChannelControlRequest(channelPath, functionCall, true);
        }

        /// <summary>
        /// Open a user interface which can be handled by the container
        /// </summary>
        /// <param name="systemTag">
        /// The SystemTag which identifies the AggregatedProject from which the request is coming
        /// </param>
        /// <param name="functionCall">
        /// A function call which is used to identify the function which should be executed (XML)
        /// </param>
        /// <returns>
        /// True if the dtm was able to oen a user interface
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override bool OpenActiveXControlRequest(string systemTag, string functionCall)
        {
            base.OpenActiveXControlRequest(systemTag, functionCall);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "OpenActiveXControlRequest", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);

                var operation = Fdt1DtmContainerManager.LoadDtmAndExecute(systemTag,
                    fdt1DtmContainer => fdt1DtmContainer.OpenActiveXControlRequest(systemTag, functionCall));
                if (operation.Executed)
                {
                    return operation.Value;
                }
            }

            var openControlRequest = OpenControlRequest(functionCall, false);
            return openControlRequest;
        }

        /// <summary>
        /// Closes an ActiveX control with the given invokeId
        /// </summary>
        /// <param name="invokeId">
        /// The unique invoke identification of this call
        /// </param>
        /// <returns>
        /// True if the DTM was able to close the ActiveX control
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override bool CloseActiveXControlRequest(string invokeId)
        {
            base.CloseActiveXControlRequest(invokeId);

            bool result = CloseControlRequest(invokeId);

            return result;
        }

        /// <summary>
        /// Closes a channel ActiveX control with the given invokeId
        /// </summary>
        /// <param name="invokeId">
        /// The unique invoke identification of this call
        /// </param>
        /// <returns>
        /// True if the DTM was able to close the channel ActiveX control
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override bool CloseChannelActiveXControlRequest(string invokeId)
        {
            base.CloseChannelActiveXControlRequest(invokeId);

            bool result = CloseControlRequest(invokeId);

            return result;
        }

        /// <summary>
        /// Callback for user dialog
        /// </summary>
        /// <param name="systemTag">
        /// The SystemTag which identifies the AggregatedProject from which the request is coming
        /// </param>
        /// <param name="userMessage">
        /// An XML string with all information for the user dialog to work like the ResultMessage
        /// Element must be filled depending on the users reaction to the message.
        /// </param>
        /// <returns>
        /// An XMLstring of the returned message which includes the operator reaction
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override string UserDialog(string systemTag, string userMessage)
        {
            // Set for the duration of the call, including the forwarding path. The finally block
            // always clears it.
            HasOpenUserDialog = true;
            try
            {
                base.UserDialog(systemTag, userMessage);

                if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
                {
                    var message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                        "UserDialog", DtmData.DeviceTypeInfo.Name);
                    LogEvent(LogEventTypeEnum.fdtInfo, message);

                    var operation = Fdt1DtmContainerManager.LoadDtmAndExecute(systemTag,
                        fdt1DtmContainer => fdt1DtmContainer.UserDialog(systemTag, userMessage));
                    if (operation.Executed)
                    {
                        return operation.Value;
                    }
                }

                //Validate Xml data
                XmlNamespaceManager namespaceManager;
                XmlDocument document = ValidateXmlData(userMessage, out namespaceManager);

                namespaceManager.AddNamespace("ns", "x-schema:FDTUserMessageSchema.xml");
                namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

                // Extract all data in the userMessage
                var element = (XmlElement)document.SelectSingleNode("ns:FDT//ns:FDTUserMessage", namespaceManager);

                //Extract parameters
                var attribute = element.GetAttributeNode("messageType");
                // Missing attributes fall back to information, OK button and OK default. Values
                // that are present must match the enum names exactly, or Enum.Parse throws.
                var messageType = attribute == null ? DTMDialog.MessageTypeEnum.messageInformation : (DTMDialog.MessageTypeEnum) Enum.Parse(typeof (DTMDialog.MessageTypeEnum), attribute.Value);

                attribute = element.GetAttributeNode("messageButtons");
                var messageButtons = attribute == null ? DTMDialog.MessageButtonsEnum.buttonsOk : (DTMDialog.MessageButtonsEnum)Enum.Parse(typeof(DTMDialog.MessageButtonsEnum), attribute.Value);

                attribute = element.GetAttributeNode("messageDefault");
                var messageDefault = attribute == null ? DTMDialog.DefaultMessageButtonsEnum.buttonOk : (DTMDialog.DefaultMessageButtonsEnum)Enum.Parse(typeof(DTMDialog.DefaultMessageButtonsEnum), attribute.Value);

                attribute = element.GetAttributeNode("title");
                var title = attribute == null ? string.Empty : attribute.Value;

                attribute = element.GetAttributeNode("helpFile");
                var helpFile = attribute == null ? string.Empty : attribute.Value;

                attribute = element.GetAttributeNode("helpContext");
                var helpContext = attribute == null ? string.Empty : attribute.Value;

                var textLines = new List<string>();

                var textLineElements = element.SelectNodes("ns:TextLine", namespaceManager);
                if (textLineElements != null && textLineElements.Count > 0)
                {
                    foreach (XmlNode textLineNode in textLineElements)
                    {
                        var textLineElement = textLineNode as XmlElement;
                        if (textLineElement != null)
                        {
                            // Only TextLine elements carrying fdt:string contribute text. The
                            // lines are joined with the platform newline, so no lines gives an
                            // empty message.
                            attribute = textLineElement.GetAttributeNode("fdt:string");
                            if (attribute != null)
                            {
                                textLines.Add(attribute.Value);
                            }
                        }
                    }
                }

                var fullMessage = string.Join(System.Environment.NewLine, textLines.ToArray());

                // Default back the return value
                var resultMessage = DTMDialog.ResultMessageEnum.nobutton;
                // When the GUI is disabled by the setting or unavailable, the result stays
                // "nobutton" and the configured status (default "denied") is returned without
                // showing anything.
                var hasGUI = Settings.GetSetting("configuration/appSettings/userMessage/add[@key = \"hasGUI\"]", true);
                var resultStatus = Settings.GetSetting("configuration/appSettings/userMessage/add[@key = \"resultStatus\"]", "denied");

                // Was the optional DTM user dialog implemented?
                if (hasGUI && Environment != null)
                {
                    var eg = Environment.EnvironmentGui;
                    if (eg != null)
                    {
                        // The status becomes "ok" only once a dialog is actually shown.
                        resultStatus = "ok";
                        // If the operator closes it himself
                        resultMessage = eg.ShowDialog(DtmId, fullMessage, title,
                            messageButtons, messageType, messageDefault, helpFile, helpContext);
                    }
                }

                //Fill the fdt:resultMessage attribute with the return value (default=nobutton)
                attribute = element.GetAttributeNode("resultMessage") ?? element.SetAttributeNode("resultMessage", string.Empty);
                attribute.Value = resultMessage.ToString();

                //Fill the fdt:resultStatus attribute with the return value (default=denied)
                attribute = element.GetAttributeNode("resultStatus") ?? element.SetAttributeNode("resultStatus", string.Empty);
                attribute.Value = resultStatus;

                var retVal = document.OuterXml;

                return retVal;
            }
            finally
            {
                HasOpenUserDialog = false;

                // Runs on every exit, including after forwarding to another DTM and after a parse
                // failure.
                if (Fdt1DtmContainerManager != null)
                {
                    this.Fdt1DtmContainerManager.BlockDtmCollection();
                }
            }
        }

        /// <summary>
        /// Callback for ending an invoked function
        /// </summary>
        /// <param name="invokeId">
        /// Unique identifier of the function call
        /// </param>
        /// <param name="success">
        /// Indicates whether the function call was successful or was canceled
        /// </param>
        public override void OnInvokedFunctionFinished(string invokeId, bool success)
        {
            base.OnInvokedFunctionFinished(invokeId, success);

            // Cleared unconditionally, even for an invoke id that does not match the current
            // request. Only the event is restricted to the matching id.
            _invokingFunction = false;

            SetDtmBusyState(false);
            OnDtmProgressOperationStopped();

            if (_invokeFunctionRequestInvokeId == invokeId)
            {
                RaiseDtmFunctionFinishedEvent(_invokeFunctionRequestFunctionId, success, new FunctionResult());
            }
        }

        /// <summary>
        /// Callback for DtmState changes
        /// </summary>
        /// <param name="systemTag">
        /// The SystemTag which identifies the AggregatedProject from which the request is coming
        /// </param>
        /// <param name="xmlDoc">
        /// it will return the whole XML
        /// </param>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override void OnStateChanged(string systemTag, string xmlDoc)
        {
            base.OnStateChanged(systemTag, xmlDoc);

            RaiseDtmStateChanged(xmlDoc);
        }

        /// <summary>
        /// Callback that indicates the end of an upload operation
        /// </summary>
        /// <param name="invokeId">
        /// The unique identifier of this upload operation
        /// </param>
        /// <param name="success">
        /// true; if upload was successful
        /// false; if upload was not completed
        /// </param>
        public override void OnUploadFinished(string invokeId, bool success)
        {
            base.OnUploadFinished(invokeId, success);

            OnDtmProgressOperationStopped();

            IsUploadOrDownloadActive = false;
            _uploadOrDownloadInvokeId = string.Empty;
            SetDtmBusyState(false);

            RaiseDtmUploadFinishedEvent(invokeId, success);
        }

        /// <summary>
        /// Callback that indicates the end of a download operation
        /// </summary>
        /// <param name="invokeId">
        /// The unique identifier of this download operation
        /// </param>
        /// <param name="success">
        /// true; if download was successful
        /// false; if download was not completed
        /// </param>
        public override void OnDownloadFinished(string invokeId, bool success)
        {
            base.OnDownloadFinished(invokeId, success);

            OnDtmProgressOperationStopped();

            IsUploadOrDownloadActive = false;
            _uploadOrDownloadInvokeId = string.Empty;

            SetDtmBusyState(false);

            RaiseDtmDownloadFinishedEvent(invokeId, success);
        }

        /// <summary>
        /// Callback for response of scan request
        /// </summary>
        /// <param name="invokeId">
        /// The unique invoke identification of this call
        /// </param>
        /// <param name="response">
        /// XML formatted string containing the data of the scan (DtmCommChannel- and EndDeviceIdentification-elements). It is up to the scan function to decide, whether, this data is complete or partially.
        /// </param>
        /// <remarks>
        /// <br/>
        /// Execution Context: Can be called from this process or another one<br/>
        /// Timing Constraints: Should respond either with content or a failure result<br/>
        /// </remarks>
        public override void OnScanResponse(string invokeId, string response)
        {
            base.OnScanResponse(invokeId, response);

            // The scan state is cleared before the handlers run. Handler exceptions are logged and
            // do not reach the DTM.
            IsScanActive = false;
            _scanInvokeId = string.Empty;
            try
            {
                var handler = ScanResponse;
                if (handler != null)
                {
                    handler(this, invokeId, response);
                }            
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, e.Message, e);
            }
        }

        /// <summary>
        /// Called when the progress has to be shown to the user
        /// </summary>
        /// <param name="systemTag">
        /// The SystemTag which identifies the AggregatedProject from which the request is coming
        /// </param>
        /// <param name="title">
        /// A text which can be used for the progress bar instead of the default text
        /// </param>
        /// <param name="percent">
        /// The value for the progress
        /// </param>
        /// <param name="show">
        /// specified whether the UI should be expanded or collapsed
        /// </param>
        public override void OnProgress(string systemTag, string title, short percent, bool show)
        {
            base.OnProgress(systemTag, title, percent, show);

            // Update Gui(s)
            var openUis = GetOpenedDtmUiContains();

            foreach (var ui in openUis)
            {
                ui.OnProgress();
            }
        }
        #endregion

        #region protected DTM function calls

        /// <summary>
        /// Start an ActiveX control representing channel data with modal or non-modal state
        /// </summary>
        /// <param name="functionId">
        /// The function id inside the functions xml hosted by the dtm
        /// </param>
        /// <param name="xmlData">
        /// The xml of the function node inside the functions xml
        /// </param>
        /// <param name="channel">
        /// The channel object
        /// </param>
        /// <param name="modal">
        /// {true | false} - Indicates whether the ActiveX control is modal or not. 
        /// If TRUE the ActiveX control is started in modal state, otherwise the ActiveX control operates in modeless state.
        /// </param>
        /// <param name="noInitialize">
        /// Indicates whether the container should call any initialize methods for the ActiveX
        /// that it was capable of calling. Some classic ActiveX GUIs don't work properly when 
        /// Initialize and Preload methods are called on them, so this option turns that off.
        /// </param>
        /// <param name="optionalInvokeId">
        /// If set then it will be the invoke id of the user interface, otherwise the container will generate one
        /// </param>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMException"></exception>
        public void StartChannelActiveX(string functionId, XmlElement xmlData, IFdtChannel channel, bool modal, bool noInitialize, string optionalInvokeId)
        {
            var strXmlData = xmlData == null ? string.Empty : xmlData.OuterXml;
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions035, strXmlData);

            var caption = string.Empty;
            var applicationId = string.Empty;
            var resizable = false;
            bool isApplicationId = false;

            if (xmlData != null)
            {
                var document = xmlData.OwnerDocument;
                var namespaceManager = new XmlNamespaceManager(document.NameTable);
                namespaceManager.AddNamespace("ns", "x-schema:DTMFunctionCallSchema.xml");
                namespaceManager.AddNamespace("func", "x-schema:DTMChannelFunctionsSchema.xml");
                namespaceManager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");

                var applicationIdElement = (XmlElement)xmlData.SelectSingleNode("appId:ApplicationId", namespaceManager);
                if (applicationIdElement != null)
                {
                    var attribute = applicationIdElement.GetAttributeNode("applicationId");
                    if (attribute != null)
                    {
                        applicationId = attribute.Value;
                    }
                }

                // The same rule as in OpenDtmUserInterface: StandardFunction defaults to
                // resizable, and the element kind decides which attribute overrides it.
                resizable = xmlData.Name == "StandardFunction";
                var resizableAttr = xmlData.GetAttributeNode(resizable ? "resizableStandardFunction" : "resizable");
                if (resizableAttr != null)
                {
                    resizable = XmlConvert.ToBoolean(resizableAttr.Value);
                }

                // Get caption for opened ActiveX
                caption = GetCaption(xmlData, namespaceManager, out isApplicationId);
            }

            var operationPhase = UserInformation.GetValidOperationPhase(DtmData.DeviceTypeInfo.SupportedFDTVersion);
            var functionXmlData = XmlFunctions.CreateFunctionCallXml(functionId, applicationId, operationPhase);

            XmlNamespaceManager fxcNamespaceManager;
            ValidateXmlData(functionXmlData, out fxcNamespaceManager);

            //ProgId is encoded in XML format, carrying input- and output arguments of the programmatic interface.
            var channelActiveXInformation = channel as IFdtChannelActiveXInformation;
            // Only channels that expose ActiveX information can host a channel control.
            if (channelActiveXInformation == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId,
                    DTMContainerResources.DTMFunctions036);
            }

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions037);
            string progId;
            try
            {
                progId = channelActiveXInformation.GetChannelActiveXProgId(functionXmlData);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, DTMContainerResources.DTMFunctions038, ex);
            }

            if (Environment == null)
            {
                throw new RuntimeFrameException(this, DTMContainerResources.DTMFunctions005);
            }

            var environmentGui = Environment.EnvironmentGui;
            if (environmentGui == null)
            {
                throw new RuntimeFrameException(this, DTMContainerResources.DTMFunctions033);
            }

            
            var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions040, progId);
            LogEvent(LogEventTypeEnum.fdtInfo, message);
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions054);

            var dtmActiveXContainer = new DtmActiveXContainer(this, Fdt12XDtmObject, DtmData.DeviceTypeInfo,
                _dtmCloseGuiRequestTimeout, noInitialize, optionalInvokeId, channel);

            // The container is registered before any window exists, so cleanup on failure must
            // remove it again; that happens below.
            AddOpenUserInterfaceContainer(functionId, dtmActiveXContainer);

            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions043);
            var closeCallback = dtmActiveXContainer;
            IEnvironmentWindow window;
            if (modal)
            {
                window = environmentGui.OpenDialog(DtmId, caption, isApplicationId, resizable, closeCallback);
            }
            else
            {
                window = environmentGui.OpenWindow(DtmId, caption, functionId, true, true, isApplicationId, resizable, closeCallback);
            }
                
            // Unlike OpenDtmUserInterface, a null window is not checked here; it would only
            // surface through StartActiveXControl.
            try
            {
                try
                {
                    dtmActiveXContainer.StartActiveXControl(progId, functionXmlData, window, resizable);
                }
                catch (Exception)
                {
                    window.CloseWindow();
                    throw;
                }

                if (modal)
                {
                    dtmActiveXContainer.ShowModal();
                }
            }
            catch (Exception)
            {
                dtmActiveXContainer.Dispose();
                RemoveUserInterfaceContainerFromList(dtmActiveXContainer);
                throw;
            }
        }

        /// <summary>
        /// Returns an XML representation of a documentation entry or a list of available documentation entries
        /// </summary>
        /// <param name="functionId">
        /// An optional identifer of a specific documentation entry
        /// </param>
        /// <returns>
        /// All basic information or a string with the specific documentation entry<br/> 
        /// </returns>
        /// <exception cref="DTMException">
        /// If an error occurred during the processing of the XML or for any other reason
        /// </exception>
        /// <exception cref="RuntimeFrameException">
        /// If the OperationPhase of the client has a not supported major version
        /// </exception>
        /// <remarks>
        /// Execution Context: Must be called as part of an MTA process
        /// </remarks>
        /// <exception cref="ArgumentNullException">
        /// Thrown if <paramref name="functionId"/> is null
        /// </exception>
        /// <exception cref="ArgumentException">
        /// Thrown if <paramref name="functionId"/> is an empty string
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// Thrown if no function with the given functionid was found or if printable settings was false
        /// </exception>
        /// <exception cref="DTMFunctionNotSupportedException">
        /// If the DTM doesn't support the function GetDocumentationXml
        /// </exception>
        /// <exception cref="NotSupportedException">
        /// Thrown if the SupportedOperationPhaseMajor does not match FDT version 1.2
        /// </exception>
        /// <exception cref="InvalidDTMStateException">
        /// Wrong DTM state (must have a state of at least configured) 
        /// </exception>
        /// <exception cref="XmlException">
        /// XML cannot be parsed
        /// </exception>
        public string GetDocumentationXml(string functionId)
        {
            // Null and empty are told apart, so each case gets its own argument exception.
            if (string.IsNullOrEmpty(functionId))
            {
                if (functionId == null)
                {
                    throw new ArgumentNullException("functionId", RuntimeFrameResources.ArgumentNullExceptionInvalidFunctionId);
                }

                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidFunctionId, "functionId");
            }

            var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions045, functionId);
            LogEvent(LogEventTypeEnum.info, message);
            var docAspect = Fdt12XDtmObject as IDtmDocumentation;
            if (docAspect == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DtmFunctionNotSupportedExceptionGetDocumentationXml);
            }

            // Calling the GetXML method will return as well the function printable information
            var printable = false; 
            XmlElement functionsEntry = null;
            // Any failure while looking up the entry is only logged. The entry then stays null,
            // the printable check is skipped, and documentation is still built.
            try
            {
                functionsEntry = ExtractFunctionFromFunctionsXml(functionId);
                switch (functionsEntry.Name)
                {
                    case "Function":
                        var attribute = functionsEntry.GetAttributeNode("printable");
                        printable = attribute != null && XmlConvert.ToBoolean(attribute.Value);
                        break;
                    case "StandardFunction":
                        var standardFunctionAttribute = functionsEntry.GetAttributeNode("printableStandardFunction");
                        // A StandardFunction is printable unless it says otherwise; a plain
                        // Function only when it says so explicitly. Other element kinds stay not
                        // printable and are rejected.
                        printable = standardFunctionAttribute == null || XmlConvert.ToBoolean(standardFunctionAttribute.Value);
                        break;
                }
            }
            catch (Exception e)
            {
                var logMessage = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.ExceptionGetDocumentationXml,
                    e.Message);
                LogEvent(LogEventTypeEnum.info, logMessage);
            }

            // A found entry that is not printable is refused.
            if (printable == false && functionsEntry != null)
            {
                throw new InvalidOperationException(DTMContainerResources.InvalidOperationExceptionGetDocumentationXml);
            }

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions046);
            
            var dtmDocumentationBuilder = new DtmDocumentationBuilder(this);

            var documentation = dtmDocumentationBuilder.GetDocumentationXml(docAspect, functionId);
            return documentation;
        }

        internal void RemoveUserInterfaceContainerFromList(DtmGuiContainerBase container)
        {
            if (container == null)
            {
                throw new ArgumentNullException("container");
            }

            var uiInfo = FindOpenUserInterfaceByGuiContainer(container);

            if (uiInfo != null)
            {
                RemoveOpenUserInterface(uiInfo);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Only the pending close timer is released here.
                if (_closeActiveXControlRequestTimer != null)
                {
                    _closeActiveXControlRequestTimer.Dispose();
                    _closeActiveXControlRequestTimer = null;
                }
            }
        }

        /// <summary>
        /// Before a DTM transitiones from the Running state to the Configured state this method will be called.
        /// </summary>
        protected override void BeforeStateTransitionFromRunningToConfigured()
        {
            ClearCachedFunctions();
        }

        /// <summary>
        /// Returns the full xml of the state RUNNING of the selected DTM (see FDT standard for detail information). Is possible
        /// to cache the result (to reduce the runtime part) so the content of the call is then
        /// guaranteed to be the same each time the DTM is used. This function can
        /// throw exceptions if it fails to work any time after it is called.
        /// </summary>
        /// <param name="useCache">
        /// Must be set to false to always return dynamic content
        /// </param>
        /// <returns>
        /// Returns the full xml of the state RUNNING of the selected DTM (see FDT standard for detail information) from cache or DTM.
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: Must be called as part of an MTA process<br/>
        /// </remarks>
        /// <exception cref="XmlException">
        /// XML cannot be parsed
        /// </exception>
        protected string GetDtmFunctions(bool useCache)
        {
            // Validate that the DTM is in a valid state
            if (DtmState < DtmStateEnum.Configured)
            {
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, 
                    DTMContainerResources.DTMFunctions056) { IsCausalProblem = true };
            }

            // The cache is used only when asked for and non-empty. An empty string means "not
            // cached", which is also the value after ClearCachedFunctions.
            if (useCache && !string.IsNullOrEmpty(_cachedFunctionXml))
            {
                LogEvent(LogEventTypeEnum.intern, DTMContainerResources.DTMFunctions001);
                return _cachedFunctionXml;
            }

            // Let's create some XML data
            var operationPhase = UserInformation.GetValidOperationPhase(DtmData.DeviceTypeInfo.SupportedFDTVersion);
            var xmlData = XmlFunctions.CreateFdtOperationPhaseXml(operationPhase);
           
            XmlNamespaceManager namespaceManager;
            ValidateXmlData(xmlData, out namespaceManager);

            // Obtain the functions
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions039);
            var functionsXml = Fdt12XDtmObject.GetFunctions(xmlData);
            try
            {
                // check whether the functions xml needs to be revalidated
                if (!functionsXml.Equals(_cachedFunctionXml))
                {
                    ValidateXmlData(functionsXml, out namespaceManager);
                }
            }
            catch (XmlException e)
            {
                throw new InvalidXMLException(this, DTMContainerResources.DTMFunctions057, e );
            }

            _cachedFunctionXml = functionsXml;
            return _cachedFunctionXml;
        }
        
        /// <summary>
        /// Call the function HandleUserInterfaceRequest of the DTM based on XmlElement
        /// </summary>
        /// <param name="functionId">
        /// The function id
        /// </param>
        /// <param name="xmlData">
        /// The xml of the function node inside the functions xml
        /// </param>
        /// <param name="modal">
        /// Defines GUI execution mode - <c>true</c> - modal execution; 
        /// <c>false</c> - non-modal execution
        /// </param>
        /// /// <param name="noInitialize">
        /// Indicates whether the container should call any initialize methods for the ActiveX
        /// that it was capable of calling. Some classic ActiveX GUIs don't work properly when 
        /// Initialize and Preload methods are called on them, so this option turns that off.
        /// </param>
        /// <param name="optionalInvokeId">
        /// If set then it will be the invoke id of the user interface, otherwise the container will generate one
        /// </param>
        /// <returns>
        /// True, if the call has been going through 
        /// False, if the call has not been going trough
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMException"></exception>
        protected virtual bool OpenDtmUserInterface(string functionId, XmlElement xmlData, bool modal, bool noInitialize, string optionalInvokeId)
        {
            var strXmlData = xmlData == null ? string.Empty : xmlData.OuterXml;
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions002, strXmlData);

            var caption = string.Empty;
            var applicationId = string.Empty;
            var resizable = true;
            var isApplicationId = false;
            var enabled = true;

            if (xmlData != null)
            {
                var document = xmlData.OwnerDocument;
                var namespaceManager = new XmlNamespaceManager(document.NameTable);
                namespaceManager.AddNamespace("ns", "x-schema:DTMFunctionCallSchema.xml");
                namespaceManager.AddNamespace("func", "x-schema:DTMFunctionsSchema.xml");
                namespaceManager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");


                var applicationIdElement = (XmlElement)xmlData.SelectSingleNode("appId:ApplicationId", namespaceManager);
                if (applicationIdElement != null)
                {
                    var attribute = applicationIdElement.GetAttributeNode("applicationId");
                    if (attribute != null)
                    {
                        applicationId = attribute.Value;
                    }
                }

                var isStandardFunction = string.Equals(xmlData.Name, "StandardFunction");
                var resizableAttr = xmlData.GetAttributeNode(isStandardFunction ? "resizableStandardFunction" : "resizable");
                // Default resizability depends on the element kind: a StandardFunction is
                // resizable unless resizableStandardFunction says otherwise; other functions are
                // fixed unless resizable is set.
                resizable = isStandardFunction;
                if (resizableAttr != null)
                {
                    resizable = XmlConvert.ToBoolean(resizableAttr.Value);
                }

                //Get caption for opened ActiveX
                caption = GetCaption(xmlData, namespaceManager, out isApplicationId);

                var statusElement = xmlData.SelectSingleNode("func:Status", namespaceManager) as XmlElement;
                if (statusElement != null)
                {
                    var attribute = statusElement.GetAttributeNode("enabled");
                    if(attribute != null)
                    {
                        enabled = XmlConvert.ToBoolean(attribute.Value);
                    }
                }
            }

            // A function marked as disabled is not opened a second time; an existing window for it
            // is brought to the front and the call counts as a success. When no window is open, it
            // still opens.
            if (!enabled)
            {
                var existingUi = FindOpenUserInterfaceByFunctionId(functionId);
                if (existingUi != null)
                {
                    existingUi.GuiContainer.RequestFocus();
                    return true;
                }
            }

            var operationPhase = UserInformation.GetValidOperationPhase(DtmData.DeviceTypeInfo.SupportedFDTVersion);
            var functionXmlData = XmlFunctions.CreateFunctionCallXml(functionId, applicationId, operationPhase);
            
            XmlNamespaceManager fxcNamespaceManager;
            ValidateXmlData(functionXmlData, out fxcNamespaceManager);

            var progId = string.Empty;
            var activeXInformation = Fdt12XDtmObject as IDtmActiveXInformation;
            if (activeXInformation != null)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions041);

                try
                {
                    progId = activeXInformation.GetActiveXProgId(functionXmlData);
                    var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions040, progId);
                    LogEvent(LogEventTypeEnum.fdtInfo, message);
                }
                catch (Exception e)
                {
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMFunctions042, e.Message);
                }
            }

            // An empty ProgId, whether absent or from a failed lookup that was only logged, means
            // the DTM supplies its own application window instead of an ActiveX control.
            if (string.IsNullOrEmpty(progId))
            {
                var dtmProgressApplication = Fdt12XDtmObject as IDtmApplication;
                if (dtmProgressApplication == null)
                {
                    // Runs before the not-supported exception is thrown, so the COM environment
                    // check can report its own problem first.
                    ComponentImplementation.Utilities.ComEnvironmentValidator.ValidateFdt100Component();

                    throw new DTMFunctionNotSupportedException(this, DtmId,
                        DTMContainerResources.DTMFunctions012);
                }

                LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions055);

                var application = new DtmApplicationContainer(this, Fdt12XDtmObject, DtmData.DeviceTypeInfo, _dtmCloseGuiRequestTimeout);
                // The container is registered before it starts, so callbacks raised while starting
                // can find it. If starting fails, the container is disposed and removed again so
                // no stale entry is left.
                AddOpenUserInterfaceContainer(functionId, application);

                try
                {
                    application.StartDtmApplication(functionXmlData, caption);
                }
                catch (Exception)
                {
                    application.Dispose();
                    RemoveUserInterfaceContainerFromList(application);
                    throw;
                }

                return true;
            }

            if (Environment == null)
            {
                throw new RuntimeFrameException(this, DTMContainerResources.DTMFunctions005);
            }

            var environmentGui = Environment.EnvironmentGui;
            if (environmentGui == null)
            {
                throw new RuntimeFrameException(this, DTMContainerResources.DTMFunctions033);
            }

            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions054);

            var dtmActiveXContainer = new DtmActiveXContainer(this, Fdt12XDtmObject, DtmData.DeviceTypeInfo,
                _dtmCloseGuiRequestTimeout, noInitialize, optionalInvokeId, null);
            AddOpenUserInterfaceContainer(functionId, dtmActiveXContainer);

            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions043);
            var closeCallback = dtmActiveXContainer;
            IEnvironmentWindow window;
            if (modal)
            {
                window = environmentGui.OpenDialog(
                    DtmId,
                    caption,
                    isApplicationId,
                    resizable,
                    closeCallback);
            }
            else
            {
                // For backward compatibility reasons, a majority of the DTMs need to have the
                // detection of an (optional) default function in place.
                // A few rare DTMs, for which this caused problems, can switch this off bay adding additional
                // setting to the config file.
                var doNotDetectOptionalDefaultFunctionId = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DoNotDetectOptionalDefaultFunctionId\"]", false);
                if (doNotDetectOptionalDefaultFunctionId)
                {
                    LogEvent(LogEventTypeEnum.info, "No optional default function ID will be detected!");
                }
                // Uses the cached functions XML, so opening a window does not query the DTM each
                // time. The cache is cleared only by ClearCachedFunctions, including the
                // Running-to-Configured transition.
                var xmlDocument = GetDtmFunctions(true);
                // Two lookups are made: the plain default function, and the default with the
                // optional default included. The window gets both flags, so it can tell a normal
                // default from an optional one.
                var normalDefaultFunctionId = XmlFunctions.GetDefaultFunctionId(xmlDocument, false, doNotDetectOptionalDefaultFunctionId);
                var defaultFunctionId = XmlFunctions.GetDefaultFunctionId(xmlDocument, true, doNotDetectOptionalDefaultFunctionId);
                var isNormalDefaultFunction = normalDefaultFunctionId == functionId;
                var isDefaultFunction = defaultFunctionId == functionId;
                window = environmentGui.OpenWindow(
                        DtmId,
                        caption,
                        functionId,
                        isNormalDefaultFunction,
                        isDefaultFunction,
                        isApplicationId,
                        resizable,
                        closeCallback);
            }

            // A null window means the environment declined to open one. The container is removed
            // but not disposed, because it never started a control.
            if (window == null)
            {
                RemoveUserInterfaceContainerFromList(dtmActiveXContainer);
                return false;
            }

            // The nested try closes the window only when the control fails to start. The outer try
            // also covers ShowModal, so any failure disposes the container and unregisters it
            // before rethrowing.
            try
            {
                try
                {
                    dtmActiveXContainer.StartActiveXControl(progId, functionXmlData, window, resizable);
                }
                catch (Exception)
                {
                    window.CloseWindow();
                    throw;
                }

                if (modal)
                {
                    dtmActiveXContainer.ShowModal();
                }
            }
            catch (Exception)
            {
                dtmActiveXContainer.Dispose();
                RemoveUserInterfaceContainerFromList(dtmActiveXContainer);
                throw;
            }

            return true;
        }

        /// <summary>
        /// Call the function HandleInvokeFunctionRequest of the DTM
        /// </summary>
        /// <param name="functionId">
        /// Invokes function defined by functionId
        /// </param>
        /// <param name="functionXmlPart">
        /// Deliver a xmlPart of the function catalog
        /// </param>
        /// <returns>
        /// True, if the call has been going through 
        /// False, if the call has not been going trough
        /// </returns>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMException"></exception>
        protected void InvokeDtmFunction(string functionId, XmlElement functionXmlPart)
        {
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions003);

            // Retrieve Application Id
            var document = functionXmlPart.OwnerDocument;
            var namespaceManager = new XmlNamespaceManager(document.NameTable);
            namespaceManager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");

            var applicationId = functionXmlPart.SelectSingleNode("appId:ApplicationId/@applicationId", namespaceManager);
            var applicationIdString = (applicationId != null) ? applicationId.Value : string.Empty;

            var operationPhase = UserInformation.GetValidOperationPhase(DtmData.DeviceTypeInfo.SupportedFDTVersion);
            var functionXmlData = XmlFunctions.CreateFunctionCallXml(functionId, applicationIdString, operationPhase);
            
            // Validate this xml
            XmlNamespaceManager fxcNamespaceManager;
            ValidateXmlData(functionXmlData, out fxcNamespaceManager);

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions006);

            // The flag is set before the request because the DTM may call
            // OnInvokedFunctionFinished synchronously inside InvokeFunctionRequest. That callback
            // clears the flag.
            _invokingFunction = true;
            _invokeFunctionRequestFunctionId = functionId;
            // A fresh GUID per invocation. OnInvokedFunctionFinished raises the finished event
            // only when the incoming invoke id matches this one.
            _invokeFunctionRequestInvokeId = Guid.NewGuid().ToString();

            bool result;
            try
            {
                OnDtmProgressOperationStarted();
                result = Fdt12XDtmObject.InvokeFunctionRequest(_invokeFunctionRequestInvokeId, functionXmlData);
            }
            catch (Exception e)
            {
                OnDtmProgressOperationStopped();
                _invokingFunction = false;
                throw new DTMException(this, DtmId, DTMContainerResources.DTMFunctions008, e);
            }

            if (!result)
            {
                OnDtmProgressOperationStopped();
                _invokingFunction = false;
                throw new DTMException(this, DtmId, DTMContainerResources.DTMFunctions007);
            }

            // Busy state is set only when the function has not already finished during the call.
            // Without this check a synchronous finish would leave the DTM busy for good.
            if (_invokingFunction)
            {
                SetDtmBusyState(true);
            }
        }

        /// <summary>
        /// Call the function HandleOpenDocumentRequest of the DTM
        /// </summary>
        /// <param name="functionId">
        /// Function identificator of a local accessible document which should be opened
        /// </param>
        /// <param name="functionXmlPart">
        /// Not used in this implementation
        /// </param>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMException"></exception>
        protected void OpenDtmDocument(string functionId, XmlElement functionXmlPart)
        {
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions004, functionXmlPart.OuterXml);

            var documentId = functionId;
            const string documentSelectionChar = ";";
            var documentSelection = string.Empty;
            // The function id may be "<DocumentId>;<DocumentSelection>". It is split at the first
            // separator only, so a selection may itself contain separators. The selection is used
            // only in the error message.
            var optionalIndicator = functionId.IndexOf(documentSelectionChar, StringComparison.OrdinalIgnoreCase);
            if (optionalIndicator >= 0)
            {
                //[<DocumentId>][;<DocumentSelection>]

                var strArray = functionId.Split(documentSelectionChar.ToCharArray(), 2);
                documentId = strArray[0];
                if (strArray.Length > 1)
                {
                    documentSelection = strArray[1];
                }
            }

            // documentId resolves to absolute path and file name
            var isHttpUrl = documentId.StartsWith(Uri.UriSchemeHttp + Uri.SchemeDelimiter, StringComparison.OrdinalIgnoreCase);
            var isHttpsUrl = documentId.StartsWith(Uri.UriSchemeHttps + Uri.SchemeDelimiter, StringComparison.OrdinalIgnoreCase);
            var isFileUrl = documentId.StartsWith(Uri.UriSchemeFile + Uri.SchemeDelimiter, StringComparison.OrdinalIgnoreCase);

            // HTTP and HTTPS addresses go straight to the shell. Only local paths and file URLs
            // are resolved and must exist.
            if (!isHttpUrl && !isHttpsUrl)
            {
                if (isFileUrl)
                {
                    try
                    {
                        documentId = new Uri(documentId).LocalPath;

                        // A file URL whose local path starts with one separator followed by a
                        // non-separator gets a second one prepended. For example,
                        // "\server\share\a.pdf" becomes "\\server\share\a.pdf", a UNC path.
                        if (documentId.Length > 2)
                        {
                            var intitalChar = documentId[0];
                            var secondChar = documentId[1];
                            if (intitalChar == Path.DirectorySeparatorChar || intitalChar == Path.AltDirectorySeparatorChar)
                            {
                                if (secondChar != Path.DirectorySeparatorChar && secondChar != Path.AltDirectorySeparatorChar)
                                {
                                    documentId = intitalChar + documentId;
                                }
                            }
                        }
                        // Forward slashes are normalized to backslashes before the existence
                        // check.
                        documentId = documentId.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar);
                    }
                    catch (Exception ex)
                    {
                        var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions010, documentId);
                        throw new DTMException(this, DtmId, message, ex);
                    }
                }
                if (!File.Exists(documentId))
                {
                    var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions010, documentId);
                    throw new DTMException(this, DtmId, message);
                }

            }

            // Start the local file or web site in a new process
            try
            {
                // Shell execute opens the document or URL with the program associated with it.
                var processStartInfo = new ProcessStartInfo(documentId)
                {
                    UseShellExecute = true
                };

                StartChildProcess(processStartInfo);
            }
            catch (Exception e)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions009, documentId, documentSelection);
                throw new DTMException(this, DtmId, message, e);
            }
        }

        /// <summary>
        /// Close all opened user interfaces
        /// </summary>
        /// <param name="forced">
        /// Indicates whether the operation is forced or not
        /// </param>
        /// <param name="callPrepareToRelease">
        /// Indicates whether the container should call the PrepareToRelease method
        /// </param>
        /// <exception cref="DTMActiveXDisposeException"></exception>
        protected virtual void CloseAllOpenedUserInterfaces(bool forced, bool callPrepareToRelease)
        {
            var openUis = GetOpenedDtmUiContains();
            if (openUis.Count > 0)
            {
                LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions044);
            }

            // Disposed or null entries are skipped. A container that is both an ActiveX and an
            // application container would receive both close calls.
            foreach (var ui in openUis)
            {
                if (ui != null && !ui.IsDisposed)
                {
                    try
                    {
                        var customUIHandler = ui as DtmActiveXContainer;
                        if (customUIHandler != null)
                        {
                            customUIHandler.CloseRequest(forced, callPrepareToRelease);
                        }

                        var dtmApplication = ui as DtmApplicationContainer;
                        if (dtmApplication != null)
                        {
                            dtmApplication.ExitApplication(forced);
                        }
                    }
                    catch (DTMActiveXDisposeException)
                    {
                        throw;
                    }
                }
            }
        }
        
        /// <summary>
        /// Call the function UploadParameterRequest}EnvironmentManager}EnvironmentFunctions} of the DTM
        /// </summary>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMUploadParameterException"></exception>
        protected void UploadParameterRequest()
        {
            IsUploadOrDownloadActive = false;

            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions016);
            var onlineParameterAspect = Fdt12XDtmObject as IDtmOnlineParameter;
            if (onlineParameterAspect == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions013);
            }

            // Set before the request for the same reason as in InvokeDtmFunction: OnUploadFinished
            // may clear it during UploadRequest, and busy state is then skipped.
            IsUploadOrDownloadActive = true;

            _uploadOrDownloadInvokeId = Guid.NewGuid().ToString();

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions047);
            try
            {
                bool result;
                try
                {
                    OnDtmProgressOperationStarted();
                    result = onlineParameterAspect.UploadRequest(_uploadOrDownloadInvokeId, "FDT");
                }
                catch (Exception e)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMUploadParameterException(this, DtmId, DTMContainerResources.DTMFunctions014, e);
                }

                if (!result)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMUploadParameterException(this, DtmId,
                        DTMContainerResources.UploadRequestReturnedFalse);
                }

                // Skipped when the upload already finished synchronously, so the busy state is not
                // left set after completion.
                if (IsUploadOrDownloadActive)
                {
                    SetDtmBusyState(true);
                }
            }
            catch (Exception)
            {
                _uploadOrDownloadInvokeId = string.Empty;
                IsUploadOrDownloadActive = false;
                throw;
            }
        }

        /// <summary>
        /// Call the function DownloadParameterRequest of the DTM
        /// </summary>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMDownloadParameterException"></exception>
        protected void DownloadParameterRequest()
        {
            IsUploadOrDownloadActive = false;

            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions017);
            var onlineParameterAspect = Fdt12XDtmObject as IDtmOnlineParameter;
            if (onlineParameterAspect == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions013);
            }

            IsUploadOrDownloadActive = true;

            _uploadOrDownloadInvokeId = Guid.NewGuid().ToString();

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions048);
            try
            {
                bool result;
                try
                {
                    OnDtmProgressOperationStarted();
                    result = onlineParameterAspect.DownloadRequest(_uploadOrDownloadInvokeId, "FDT");
                }
                catch (Exception e)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMDownloadParameterException(this, DtmId, DTMContainerResources.DTMFunctions015, e);
                }

                if (!result)
                {
                    OnDtmProgressOperationStopped();
                    throw new DTMDownloadParameterException(this, DtmId,
                        DTMContainerResources.DownloadRequestReturnedFalse);
                }

                // Skipped when OnDownloadFinished already ran during DownloadRequest.
                if (IsUploadOrDownloadActive)
                {
                    SetDtmBusyState(true);
                }
            }
            catch (Exception)
            {
                _uploadOrDownloadInvokeId = string.Empty;
                IsUploadOrDownloadActive = false;
                throw;
            }
        }

        /// <summary>
        /// Cancel a dtm operation
        /// </summary>
        /// <remarks>
        /// <br/>
        /// Execution Context: This will be called from the DTM process itself.
        /// </remarks>
        /// <exception cref="DTMFunctionNotSupportedException"></exception>
        protected bool CancelOperationRequest()
        {
            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions018);

            var onlineParameterAspect = Fdt12XDtmObject as IDtmOnlineParameter;
            if (onlineParameterAspect == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions013);
            }
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMFunctions049);

            // Cancels by the upload/download invoke id. It is empty when nothing is active, and
            // then the DTM decides the result.
            var success = onlineParameterAspect.CancelAction(_uploadOrDownloadInvokeId);
            if (!success)
            {
                LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions020);
                return false;
            }

            LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMFunctions019);

            // State is reset here only after the DTM accepted the cancel. A refused cancel leaves
            // the operation marked active.
            IsUploadOrDownloadActive = false;
            _uploadOrDownloadInvokeId = string.Empty;
            SetDtmBusyState(false);
            OnDtmProgressOperationStopped();

            return true;
        }

        /// <summary>
        /// Raises the DtmUploadFinished event of IEvents
        /// </summary>
        /// <param name="invokeId">Unique identifier of the operation</param>
        /// <param name="success">Indicates whether the operation could be finished 
        /// without an exception being raised.</param>
        protected void RaiseDtmUploadFinishedEvent(string invokeId, bool success)
        {
            // The setting chooses posting to the synchronization context over raising inline.
            // Posting decouples event handlers from the DTM callback thread, and the inline path
            // is kept when no context is registered.
            var decoupleEvents = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DecoupleFdt1DtmEvents\"]", false);
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            // Is a synchronization context available
            if (decoupleEvents && synchronizationContext != null)
            {
                synchronizationContext.Post(()=>
                {
                    Events.OnDtmUploadFinished(this, DtmId, success);
                });
            }
            else
            {
                Events.OnDtmUploadFinished(this, DtmId, success);
            }
        }

        /// <summary>
        /// Raises the DtmDownloadFinished event of IEvents
        /// </summary>
        /// <param name="invokeId">Unique identifier of the operation</param>
        /// <param name="success">Indicates whether the operation could be finished
        /// without an exception being raised.</param>
        protected void RaiseDtmDownloadFinishedEvent(string invokeId, bool success)
        {
            var decoupleEvents = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DecoupleFdt1DtmEvents\"]", false);
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            // Is a synchronization context available
            if (decoupleEvents && synchronizationContext != null)
            {
                synchronizationContext.Post(()=>
                {
                    Events.OnDtmDownloadFinished(this, DtmId, success);
                });
            }
            else
            {
                Events.OnDtmDownloadFinished(this, DtmId, success);
            }
        }

        /// <summary>
        /// Raises the DtmFunctionFinished event of IEvents
        /// </summary>
        /// <param name="functionId">A string which defines the function which causes the progress</param>
        /// <param name="success">Indicates whether the operation could be finished
        /// without an exception being raised.</param>
        /// <param name="functionResult">Result of DTM function call.</param>
        protected virtual void RaiseDtmFunctionFinishedEvent(string functionId, bool success, FunctionResult functionResult)
        {
            var decoupleEvents = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DecoupleFdt1DtmEvents\"]", false);
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            // Is a synchronization context available
            if (decoupleEvents && synchronizationContext != null)
            {
                synchronizationContext.Post(()=>
                {
                    Events.OnDtmFunctionFinished(this, DtmId, functionId, success, functionResult);
                });
            }
            else
            {
                Events.OnDtmFunctionFinished(this, DtmId, functionId, success, functionResult);
            }
        }

        /// <summary>
        /// Extracts the function id from a functionCall xml.
        /// </summary>
        /// <param name="functionCall">function id as a string read from the xml</param>
        /// <returns></returns>
        protected string ExtractFunctionIdFromFunctionCall(string functionCall)
        {
            XmlNamespaceManager namespaceManager;
            var document = ValidateXmlData(functionCall, out namespaceManager);

            namespaceManager.AddNamespace("ns", "x-schema:DTMFunctionCallSchema.xml");
            namespaceManager.AddNamespace("function", "x-schema:DTMFunctionsSchema.xml");

            var attribute = document.SelectSingleNode("ns:FDT//ns:FDTFunctionCall/@function:functionId", namespaceManager);
            if (attribute == null)
            {
                return null;
            }

            var functionId = attribute.Value;
            return functionId;
        }

        /// <summary>
        /// Clears the cached functions so that the next automatic or manual request for functions will retrieve new functions.
        /// </summary>
        protected void ClearCachedFunctions()
        {
            _cachedFunctionXml = string.Empty;
        }

        #endregion

        #region private

        private static string GetCaption(XmlElement xmlData, XmlNamespaceManager namespaceManager, out bool isApplicationId)
        {
            // Caption priority: the application id, then a non-empty label, then fdt:name, then
            // empty. isApplicationId is true only for the first.
            var caption = xmlData.SelectSingleNode("appId:ApplicationId/@applicationId", namespaceManager);
            if (caption != null)
            {
                var captionString = caption.Value;
                isApplicationId = true;
                return captionString;
            }

            isApplicationId = false;
            var labelAttribute = xmlData.GetAttributeNode("label");
            if (labelAttribute != null)
            {
                var labelString = labelAttribute.Value;
                if (!string.IsNullOrEmpty(labelString))
                {
                    return labelString;
                }
            }

            // The name is returned even when empty, unlike the label.
            var nameAttribute = xmlData.GetAttributeNode("fdt:name");
            if (nameAttribute != null)
            {
                var nameString = nameAttribute.Value;
                return nameString;
            }

            return string.Empty;
        }

        /// <summary>
        /// Any lookup failure yields null, and callers then open the interface without function
        /// metadata: default caption, resizability and enabled state.
        /// </summary>
        private XmlElement GetFunctionEntry(string functionId)
        {
            try
            {
                var retVal = ExtractFunctionFromFunctionsXml(functionId);
                return retVal;
            }
            catch
            {
                return null;
            }
        }

        private bool OpenControlRequest(string functionCall, bool modal)
        {
            var functionId = ExtractFunctionIdFromFunctionCall(functionCall);
            // A function call without a function id is refused without opening anything.
            if (functionId == null)
            {
                return false;
            }

            var functionEntry = GetFunctionEntry(functionId);
            var retVal = OpenDtmUserInterface(functionId, functionEntry, modal, false, string.Empty);
            return retVal;
        }

        private bool CloseControlRequest(InvokeId invokeId)
        {
            var openUis = GetOpenedDtmUiContains();
            foreach (var ui in openUis)
            {
                var customUIHandler = ui as DtmActiveXContainer;
                if (customUIHandler != null)
                {
                    // Invoke ids are matched case-insensitively, the same as in
                    // FindOpenUserInterfaceByInvokeId.
                    if (string.Compare(ui.InvokeId, invokeId, StringComparison.OrdinalIgnoreCase) == 0)
                    {
                        // A container without a loaded control cannot be closed this way, and the
                        // request fails.
                        if(!customUIHandler.HasActiveXControl)
                        {
                            return false;
                        }

                        // Close the channel active x control
                        if (!customUIHandler.OnDtmCloseRequest())
                        {
                            // Error
                            return false;
                        }

                        var callback = new TimerCallback(TimerCloseControlRequest);
                        // One-shot timer firing after 1 ms, so the actual close runs on a pool
                        // thread after this request has returned true to the DTM. Only one timer
                        // field exists, so a second close before the first fires replaces it
                        // without disposing the earlier one.
                        _closeActiveXControlRequestTimer = new Timer(callback, customUIHandler, 1, Timeout.Infinite);
                    }
                }
            }

            // Also returns true when no open interface carries this invoke id, so an unknown id is
            // reported as closed.
            return true;
        }

        private void TimerCloseControlRequest(object state)
        {
            // The timer fires once only, so it is disposed at the start of its own callback and
            // the field is cleared.
            if (_closeActiveXControlRequestTimer != null)
            {
                _closeActiveXControlRequestTimer.Dispose();
                _closeActiveXControlRequestTimer = null;
            }

            var window = (IEnvironmentWindowCallback)state;
            try
            {
                var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
                // The timer callback runs on a pool thread; when a synchronization context exists
                // and this thread lacks access, the close is posted to the context's thread.
                // Without a context the close runs directly on the timer thread.
                if (synchronizationContext != null && !synchronizationContext.HasAccess)
                {
                    synchronizationContext.Post(() =>
                    {
                        window.CloseRequest(false, true);
                    });
                }
                else
                {
                    window.CloseRequest(false, true);
                }
            }
            catch
            {
                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMActiveXContainer016);
            }
        }
        
        private bool OpenChannelControlRequest(string channelPath, string functionCall, bool modal)
        {
            var functionId = ExtractFunctionIdFromFunctionCall(functionCall);
            if (functionId == null)
            {
                return false;
            }

            try
            {
                // The channel path is split into a DTM URI (part 0) and a channel id (part 1).
                // Every failure is logged and reported as false, not thrown.
                var dtmUri = XmlFunctions.RetrievePartFromChannelPath(channelPath, 0);
                var item = Fdt1DtmContainerManager.GetDtmListItem(dtmUri);

                // The DTM proxy is disposed when this block ends, once StartChannelActiveX
                // returns. For a modal dialog that is after it has closed.
                using (var proxy = item.OpenDTM())
                {
                    var channelId = XmlFunctions.RetrievePartFromChannelPath(channelPath, 1);
                    var channelProxy = (IFDT12xCommChannelProxy)proxy.GetCommChannelByChannelId(channelId);

                    var functionEntry = GetFunctionEntry(functionId);
                    StartChannelActiveX(functionId, functionEntry, channelProxy.FDTChannel as IFdtChannel, modal, false, string.Empty);
                    return true;
                }

            }
            catch (Exception e)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMFunctions034, " - ", e.Message);
                LogEvent(LogEventTypeEnum.exception, message, e);
            }

            return false;
        }

        private OpenUserInterfaceInfo FindOpenUserInterfaceByInvokeId(InvokeId invokeId)
        {
            lock (_openUserInterfaceLock)
            {
                return _openUserInterfaces.FirstOrDefault(it => string.Compare(it.InvokeId, invokeId, StringComparison.OrdinalIgnoreCase) == 0);
            }
        }

        private OpenUserInterfaceInfo FindOpenUserInterfaceByFunctionId(FunctionId functionId)
        {
            lock (_openUserInterfaceLock)
            {
                return _openUserInterfaces.FirstOrDefault(it => it.FunctionId == functionId);
            }
        }

        private OpenUserInterfaceInfo FindOpenUserInterfaceByGuiContainer(DtmGuiContainerBase container)
        {
            lock (_openUserInterfaceLock)
            {
                return _openUserInterfaces.FirstOrDefault(it => ReferenceEquals(it.GuiContainer, container));
            }
        }

        private ReadOnlyCollection<DtmGuiContainerBase> GetOpenedDtmUiContains()
        {
            lock (_openUserInterfaceLock)
            {
                // Returns a copy so callers can iterate while containers are closed and removed
                // from the list.
                return _openUserInterfaces.Select(it => it.GuiContainer).ToList().AsReadOnly();
            }
        }

        private void AddOpenUserInterfaceContainer(string functionId, DtmGuiContainerBase container)
        {
            if (container == null)
            {
                throw new ArgumentNullException("container");
            }

            var info = new OpenUserInterfaceInfo(functionId, container);
            // The opening notification is raised before the entry is added, outside the lock.
            OnDtmUiOpening(info.InvokeId);
            lock (_openUserInterfaceLock)
            {
                _openUserInterfaces.Add(info);
            }
        }

        private void RemoveOpenUserInterface(OpenUserInterfaceInfo info)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            lock (_openUserInterfaceLock)
            {
                _openUserInterfaces.Remove(info);

                // The closed notification is raised while the lock is still held, so a handler
                // that re-enters this list on another thread waits.
                OnDtmUiClosed(info.InvokeId);
            }
        }
        #endregion
    }
}
