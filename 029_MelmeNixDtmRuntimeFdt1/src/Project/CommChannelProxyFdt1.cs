/*
 * Wraps one FDT 1.x communication channel of a DTM behind the runtime's channel-proxy interfaces.
 * Reads of the functions XML, function info, reports and default function all ask the channel's
 * ActiveX information interface for fresh functions XML, validated through the DTM container.
 * GUI-opening and execution calls look up a Gui or ScriptGui element in that XML and hand it to
 * the container to start the channel user interface. Scans run through a ScanManagerFdt1 owned by
 * this proxy, after the DTM is marked busy and taken online; the isScanPending and isScanCanceled
 * flags let CancelScan stop a scan that has not yet reached the scan manager. The constructor
 * subscribes to container events, and Dispose or the container's Disposed event unsubscribes them.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt1;
using ApplicationId = Fdt.Dtm.Functions.ApplicationId;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
   internal class CommChannelProxyFdt1 : ChannelProxyBaseFdt1, IDisposable, ICommChannelProxy, IProxyBaseFunctions, IFDT12xCommChannelProxy
   {
      #region Private Fields

      /// <summary>
      /// Handed out through ICommChannelProxy.Events; OnDtmChannelFunctionChanged re-raises
      /// container notifications through it with this proxy as sender.
      /// </summary>
      private readonly CommChannelProxyEvents proxyEvents;
      /// <summary>
      /// Created once per proxy over the same channel; IsScanActive tells CancelScan whether a scan
      /// has reached the manager.
      /// </summary>
      private readonly ScanManagerFdt1 scanManager;
      /// <summary>
      /// Source of the DTM id, busy check and GoOnline used by Scan; set to null in Dispose.
      /// </summary>
      private DtmProxyFdt1 dtmProxy;
      /// <summary>
      /// isScanPending is true only while Scan runs, including while it waits in GoOnline;
      /// isScanCanceled records a cancel requested during that window.
      /// </summary>
      private bool isScanPending, isScanCanceled, hideIdentificationArea;

      #endregion


      #region Constructor

      /// <summary>
      /// The channel is cast to IFdtChannel for both the base class and the scan manager; the cast
      /// yields null when the object lacks that interface.
      /// </summary>
      public CommChannelProxyFdt1(DtmProxyFdt1 runtimeManager, IFdtCommunication channel, string channelPath, string channelId, IBaseAspects baseAspects)
         : base(runtimeManager.DtmContainerFdt1, channel as IFdtChannel, channelPath, channelId, baseAspects)
      {
         this.proxyEvents = new CommChannelProxyEvents();
         this.dtmProxy = runtimeManager;
         this.scanManager = new ScanManagerFdt1(this, runtimeManager.DtmContainerFdt1, channel as IFdtChannel);

         // Runs after proxyEvents is assigned, so a notification arriving through a handler always
         // finds the event source in place.
         this.SubscribeEvents();
      }

      #endregion

      #region ICommChannelProxy Members

      IReadOnlyCollection<BusProtocol> ICommChannelProxy.SupportedProtocols
      {
         get { return GetSupportedProtocols(); }
      }

      /// <summary>
      /// Throws DTMFunctionNotSupportedException instead of returning null when the channel does
      /// not implement IFdtCommunication.
      /// </summary>
      IFdtCommunication IFDT12xCommChannelProxy.FDTChannel
      {
         get
         {
            var channel = this.FdtChannel as IFdtCommunication;
            if (channel != null)
            {
               return channel;
            }

            string message = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy004, this.ChannelId);
            throw new DTMFunctionNotSupportedException(this, this.DtmContainerFdt1.DtmId, message);
         }
      }

      string ICommChannelProxy.ChannelID
      {
         get { return this.ChannelId; }
      }

      /// <summary>
      /// Returns the channel id, the same value as ChannelID.
      /// </summary>
      string ICommChannelProxy.ChannelLabel
      {
         get { return this.ChannelId; }
      }

      #endregion

      #region IFDT12xCommChannelProxy and ICommChannelProxy Members

      ICommChannelProxyEvents ICommChannelProxy.Events
      {
         get { return this.proxyEvents; }
      }

      string IFDT12xCommChannelProxy.ChannelPath
      {
         get { return base.ChannelPath; }
      }

      /// <summary>
      /// Is null when the channel has no ActiveX information interface; any failure while fetching
      /// is rethrown as a runtime frame exception.
      /// </summary>
      public string FDTXmlFunctions
      {
         get
         {
            try
            {
               return this.GetChannelFunctionsXml();
            }
            catch (Exception ex)
            {
               throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy006, ex);
            }
         }
      }

      /// <summary>
      /// Each read fetches the XML from the DTM again and parses it into a new FunctionInfo.
      /// </summary>
      FunctionInfo IProxyBaseFunctions.DTMFunctions
      {
         get
         {
            var fInfo = new FunctionInfo();
            var schema = new DtmChannelFunctionsSchema();
            schema.ParseFdtElement(this.FDTXmlFunctions, fInfo);
            return fInfo;
         }
      }

      /// <summary>
      /// Null when no functions XML can be fetched or no default function is found.
      /// </summary>
      public string DefaultFunctionId
      {
         get
         {
            var xml = this.GetChannelFunctionsXml();
            if (xml == null)
            {
               return null;
            }

            // The debug setting defaults to false; when true, a marker is logged and the flag is
            // also passed to the lookup.
            bool isLogging = base.Settings.GetSetting("DebugFDTChannelFunctionsXml", false);
            if (isLogging)
            {
               LogEvent(LogEventTypeEnum.Debug, "FDT CHANNEL FUNCTIONS XML", new object[0]);
            }

            // Capabilities are taken into account only once the container state is Initialized or
            // later in the state order.
            var useCapabilities = this.DtmContainerFdt1.DtmState >= DTMStateMachineEnum.Initialized;
            XmlElement functionElement;
            return XmlFunctions.GetDefaultChannelFunctionId(xml, useCapabilities, out functionElement, isLogging);
         }
      }

      /// <summary>
      /// Parses report entries from the same functions XML, so each read also queries the DTM
      /// again.
      /// </summary>
      public ReportInfo AvailableReports
      {
         get
         {
            var info = new ReportInfo();

            var schema = new DtmReportsSchema();
            schema.ParseFdtElement(this.FDTXmlFunctions, info);

            return info;
         }
      }

      public bool HideIdentificationAreaOnUiFunctions
      {
         get { return hideIdentificationArea; }
         set { hideIdentificationArea = value; }
      }

      string IFDT12xCommChannelProxy.GetFDTXmlParameters(string arguments)
      {
         return GetChannelParameters(arguments);
      }

      void IFDT12xCommChannelProxy.SetFDTXMLParameters(string fdtXmlArguments, string parameterValues)
      {
         this.SetChannelParameters(fdtXmlArguments, parameterValues);
      }

      #region Scan Functions Members

      /// <summary>
      /// Order matters: validate arguments and busy state, mark pending, set the DTM busy, register
      /// the scan, go online, then hand off to the scan manager.
      /// </summary>
      public void Scan(ScanRequestFdt1 scanRequest, DTMScanResultHandler resultReceivedCallback, DTMScanResultHandler scanFinishedCallback, bool transformShortAddressIntoExtended)
      {
         if (scanRequest == null) { throw new DTMScanRequestException(this, dtmProxy.DTMID, FrameProjectResources.CommChannelProxy023); }
         if (scanFinishedCallback == null) { throw new DTMScanRequestException(this, dtmProxy.DTMID, FrameProjectResources.CommChannelProxy024); }
         // A busy DTM rejects the scan before any state is changed, so nothing needs undoing.
         if (dtmProxy.IsBusy)
         {
            throw new DTMScanRequestException(this, dtmProxy.DTMID, FrameProjectResources.CommChannelProxy022);
         }

         try
         {
            // Resets the cancel flag left by an earlier scan and opens the window in which
            // CancelScan only records a request.
            this.isScanCanceled = false;
            this.isScanPending = true;

            this.DtmContainerFdt1.SetDtmBusyState(true);

            this.RegisterScan();
            // CancelScan may run while GoOnline is connecting; since the scan manager is not yet
            // active, it only sets isScanCanceled, which is checked next.
            dtmProxy.GoOnline(ConnectMode.autoconnect);
            // A cancel during connection undoes the busy state and registration and returns
            // without starting the scan or calling any callback.
            if (isScanCanceled)
            {
               this.DtmContainerFdt1.SetDtmBusyState(false);
               this.UnregisterScan();
               return;
            }

            this.scanManager.ScanChannel(scanRequest, resultReceivedCallback, scanFinishedCallback, transformShortAddressIntoExtended);
         }
         catch (Exception ex)
         {
            // Failures restore the busy state and registration before rethrowing, so a failed
            // start does not leave the DTM marked busy.
            this.DtmContainerFdt1.SetDtmBusyState(false);
            this.UnregisterScan();

            string scanInitializeErrorMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy013, this.ChannelId);
            throw RuntimeFrameException.GetCausalException(this, scanInitializeErrorMessage, ex);
         }
         finally
         {
            // Cleared on every path; afterwards CancelScan with no active manager scan throws
            // instead of recording a request.
            this.isScanPending = false;
         }
      }
      #endregion

      #region Scan Functions Members

      /// <summary>
      /// Wraps the basic request in ScanRequestFdt1 and never transforms short addresses into
      /// extended ones.
      /// </summary>
      public void Scan(ScanRequestBasic scanRequest, DTMScanResultHandler resultReceivedCallback, DTMScanResultHandler scanFinishedCallback)
      {
         this.Scan(new ScanRequestFdt1(scanRequest), resultReceivedCallback, scanFinishedCallback, false);
      }

      /// <summary>
      /// Returns true after recording a cancel for a scan still connecting, throws if no scan is
      /// pending or active, and otherwise returns the manager's result.
      /// </summary>
      bool ICommChannelProxy.CancelScan()
      {
         if (scanManager.IsScanActive == false)
         {
            if (this.isScanPending)
            {
               this.isScanCanceled = true;
               return true;
            }

            throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionScanningIsNotActive);
         }
         try
         {
            // Busy state and registration are cleared only when the manager reports the scan
            // stopped; on false they are left as they are.
            bool isScanStopped = scanManager.CancelScan();
            if (isScanStopped)
            {
               scanManager.DtmContainerFdt1.SetDtmBusyState(false);
               this.UnregisterScan();

            }
            return isScanStopped;
         }
         catch (Exception ex)
         {
            string errorCancel = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy021, this.ChannelId);
            throw RuntimeFrameException.GetCausalException(this, errorCancel, ex);
         }
      }

      #endregion

      #region Function Workflow Members

      /// <summary>
      /// The default function is the default channel GUI, opened without auto-close.
      /// </summary>
      public virtual bool ExecuteDefaultFunction()
      {
         return this.OpenGUI(false);
      }

      /// <summary>
      /// Returns false when no functions XML or no default function id exists; other failures are
      /// wrapped with the same message as the application-id overload.
      /// </summary>
      public virtual bool OpenGUI(bool autoCloseWithCloseProxy)
      {
         try
         {
            var xml = this.GetChannelFunctionsXml();
            if (xml == null)
            {
               return false;
            }

            bool isDebuggingEnabled = base.Settings.GetSetting("DebugFDTChannelFunctionsXml", false);
            if (isDebuggingEnabled)
            {
               LogEvent(LogEventTypeEnum.Debug, "FDT CHANNEL FUNCTIONS XML", new object[0]);
            }

            var useCapabilities = this.DtmContainerFdt1.DtmState >= DTMStateMachineEnum.Initialized;
            XmlElement xmlElement;
            var functionId = XmlFunctions.GetDefaultChannelFunctionId(xml, useCapabilities, out xmlElement, isDebuggingEnabled);
            if (functionId == null)
            {
               return false;
            }

            // Starts the GUI with no GUI tag: the tag flag is false and the tag text empty.
            this.DtmContainerFdt1.StartChannelActiveX(functionId, xmlElement, this.FdtChannel, autoCloseWithCloseProxy, false, String.Empty);
            return true;
         }
         catch (Exception ex)
         {
            throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy007, ex);
         }
      }

      public virtual bool OpenGUI(ApplicationId kernelAppID)
      {
         return this.OpenGUI(kernelAppID, false);
      }

      /// <summary>
      /// Returns false when there is no functions XML, no Gui element matches, or that element
      /// lacks function_ref; otherwise it starts the GUI named by function_ref.
      /// </summary>
      public virtual bool OpenGUI(ApplicationId kernelAppID, bool autoCloseWithCloseProxy)
      {
         string funcID = "function_id";
         // Joins the function_id prefix with the application id's text; the result is used both
         // inside the element path and as the compared application_id value.
         string funcIDValue = funcID + kernelAppID;
         try
         {
            string xml = this.GetChannelFunctionsXml();
            if (xml == null)
            {
               return false;
            }
            XmlDocument doc = new XmlDocument();
            // The function_id prefix registered here is the same string used at the start of
            // funcIDValue.
            XmlNamespaceManager namespaceManager = new XmlNamespaceManager(doc.NameTable);
            namespaceManager.AddNamespace("pt", "http://class.dtm.fdt.org/1.0");
            namespaceManager.AddNamespace(funcID, "http://types.dtm.fdt.org/functions/1.0");
            namespaceManager.AddNamespace("Fdt", "http://www.fdt-jip.org/XMLSchema11/FDT_1.2_Data.xsd");


            doc.LoadXml(xml);
            String xPath = "pt:Channel/";
            xPath += funcIDValue;
            xPath += "Guis/Gui[@application_id='";
            xPath += funcIDValue;
            xPath += "']";

            XmlElement curNode = (XmlElement)doc.SelectSingleNode(xPath, namespaceManager);

            if (curNode == null)
            {
               return false;
            }
            XmlAttribute attr = curNode.GetAttributeNode("function_ref");
            if (attr == null)
            {
               return false;
            }

            // The function_ref attribute value becomes the function id passed to the container,
            // together with the matched element.
            this.DtmContainerFdt1.StartChannelActiveX(attr.Value, curNode, FdtChannel, autoCloseWithCloseProxy, false, String.Empty);
            return true;

         }
         catch (Exception ex)
         {
            throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy007, ex);
         }
      }

      /// <summary>
      /// Closes every user interface the container has open, not only those started by this proxy.
      /// </summary>
      void IProxyBaseFunctions.CloseAllGUIs()
      {
         try
         {
            this.DtmContainerFdt1.CloseAllOpenedUserInterfaces(false);
         }
         catch (Exception ex)
         {
            throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.CommChannelProxy009, ex);
         }
      }

      /// <summary>
      /// Only ExecutableFunction items are accepted; the function runs non-modally and the result
      /// is always Guid.Empty.
      /// </summary>
      public Guid ExecuteFunction(FunctionItem function)
      {
         var executableFunction = function as ExecutableFunction;
         if (executableFunction == null)
         {
            throw new InvalidOperationException(FrameProjectResources.CommChannelProxy008);
         }

         this.ExecuteFunction(executableFunction.FunctionId.ToString(CultureInfo.InvariantCulture), false);
         return Guid.Empty;
      }

      /// <summary>
      /// Runs the function non-modally, identified by its id formatted with the invariant culture.
      /// </summary>
      public void ExecuteCommandFunction(ExecutableFunction function, FdtList<FunctionArgument> arguments)
      {
         this.ExecuteFunction(function.FunctionId.ToString(CultureInfo.InvariantCulture), false);
      }

      /// <summary>
      /// A null id throws ArgumentNullException, an empty one ArgumentException; both are thrown
      /// before the try block, so they are not wrapped.
      /// </summary>
      public virtual void ExecuteFunction(string functionId, bool showModal)
      {
         if (String.IsNullOrEmpty(functionId))
         {
            if (functionId == null)
            {
               throw new ArgumentNullException("functionId", RuntimeFrameResources.ArgumentNullExceptionInvalidFunctionId);
            }

            throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidFunctionId, "functionId");
         }

         // An optional GuiTag= marker, found case-insensitively, splits the id; for "17GuiTag=x"
         // the function id becomes "17" and hasTagValue is true.
         string tagName = "GuiTag=";
         int tagPartIndex = functionId.IndexOf(tagName, StringComparison.OrdinalIgnoreCase);
         bool hasTagValue = tagPartIndex > -1;
         string guiTag = String.Empty;
         if (hasTagValue)
         {
            string functionValue = functionId.Substring(0, tagPartIndex);
            guiTag = functionId.Substring(tagPartIndex + tagName.Length + 1);
            functionId = functionValue;
         }

         string loggingMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy011, functionId);
         this.LogEvent(LogEventTypeEnum.Debug, loggingMessage);

         try
         {
            bool isBrowser = false;
            bool isScript = false;
            // Fetches and parses the functions XML again; a missing element is reported as an
            // error rather than a false return.
            var functionElement = this.FindFunctionElement(functionId);
            if (functionElement == null)
            {
               loggingMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy010, functionId);
               throw new RuntimeFrameException(this, loggingMessage);
            }
            // The element name selects the kind: Gui and ScriptGui are the only accepted names,
            // and any other name throws.
            string functionType = functionElement.Name;
            switch (functionType)
            {
               case "Gui":
                  isBrowser = true;
                  break;
               case "ScriptGui":
                  isScript = true;
                  break;
            }

            if (!(isBrowser || isScript))
            {
               throw new RuntimeFrameException(this, FrameProjectResources.CommChannelProxy008);
            }

            // hasTagValue tells the container whether guiTag carries a value from the id.
            this.DtmContainerFdt1.StartChannelActiveX(functionId, functionElement, this.FdtChannel, showModal, hasTagValue, guiTag);
         }
         catch (Exception ex)
         {
            // Exceptions raised inside the try block, including the two thrown above, pass through
            // GetCausalException with a message naming the function id.
            string errorMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy009, functionId);
            throw RuntimeFrameException.GetCausalException(this, errorMessage, ex);
         }
      }

      /// <summary>
      /// Reports are not offered for a channel; every call throws.
      /// </summary>
      string IProxyBaseFunctions.GetReport(int reportType, Uri destinationFolder)
      {
         throw new InvalidOperationException(FrameProjectResources.CommChannelProxy008);
      }
      #endregion

      #endregion

      #region IDisposable Members

      /// <summary>
      /// Releases base resources first, then detaches container handlers and drops the DTM proxy
      /// reference.
      /// </summary>
      public void Dispose()
      {
         this.DisposeInternal();
         this.UnsubscribeEvents();
         this.dtmProxy = null;

         GC.SuppressFinalize(this);
      }
      #endregion

      #region Private / internal Functions Members

      /// <summary>
      /// Builds an operation-phase request from the user's valid phase for the DTM's supported FDT
      /// version, validates it, asks the channel for its functions, and validates the reply before
      /// returning it.
      /// </summary>
      private string GetChannelFunctionsXml()
      {
         ITypeInfoProvider deviceInfo = this.DtmContainerFdt1.DtmDeviceTypeInfo;

         this.LogEvent(LogEventTypeEnum.Debug, FrameProjectResources.CommChannelProxy005);

         XmlNamespaceManager nsmgr = null;
         string request = XmlFunctions.CreateFdtOperationPhaseXml(base.UserInformation.GetValidOperationPhase(deviceInfo.SupportedFDTVersion));
         this.DtmContainerFdt1.ValidateXmlData(request, out nsmgr);

         var channelActiveX = this.FdtChannel as IFdtChannelActiveXInformation;
         // A channel without the ActiveX information interface yields null, which every caller
         // treats as no functions.
         if (channelActiveX == null)
         {
            string cannotRetrieveFunctionsMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy019, this.ChannelId);
            LogEvent(LogEventTypeEnum.Debug, cannotRetrieveFunctionsMessage);
            return null;
         }

         try
         {
            string startRetrieveFunctionsMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy020, this.ChannelId);
            this.DtmContainerFdt1.LogDtmEvent(LogEventTypeEnum.Warning, startRetrieveFunctionsMessage);

            // Both the request and the returned XML pass through ValidateXmlData; a failure in
            // either step is rethrown with a message naming the channel.
            var xmlFunctions = channelActiveX.GetChannelFunctions(request);
            this.DtmContainerFdt1.ValidateXmlData(xmlFunctions, out nsmgr);
            return xmlFunctions;
         }
         catch (Exception ex)
         {
            string retrieveErrorMessage = String.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy026, this.ChannelId);
            throw RuntimeFrameException.GetCausalException(this, retrieveErrorMessage, ex);
         }
      }

      /// <summary>
      /// Looks for a Gui element with the given function_ref first and falls back to ScriptGui;
      /// returns null when neither matches or no XML is available.
      /// </summary>
      private XmlElement FindFunctionElement(string functionId)
      {
         string xmlFunctions = this.GetChannelFunctionsXml();
         if (xmlFunctions == null)
         {
            return null;
         }

         XmlNamespaceManager nsmgr = null;
         // ValidateXmlData supplies both the parsed document and a namespace manager, to which the
         // prefixes used in the paths are added.
         var doc = this.DtmContainerFdt1.ValidateXmlData(xmlFunctions, out nsmgr);
         nsmgr.AddNamespace("pt", "http://class.dtm.fdt.org/1.0");
         nsmgr.AddNamespace("function_id", "http://types.dtm.fdt.org/functions/1.0");
         nsmgr.AddNamespace("Fdt", "http://www.fdt-jip.org/XMLSchema11/FDT_1.2_Data.xsd");

         string xPath = "pt:Channel/Guis/Gui[@function_ref='" + functionId + "']";
         var condition = (XmlElement)doc.SelectSingleNode(xPath, nsmgr);
         if (condition != null)
         {
            return condition;
         }

         xPath = "pt:Channel/ScriptGuis/ScriptGui[@function_ref='" + functionId + "']";
         condition = (XmlElement)doc.SelectSingleNode(xPath, nsmgr);
         return condition;
      }

      #region IDisposable Support 
      /// <summary>
      /// Without a container there was nothing to subscribe to, so there is nothing to remove.
      /// </summary>
      private void UnsubscribeEvents()
      {
         if (this.DtmContainerFdt1 == null)
         {
            return;
         }

         MelmeNix.Runtime.IDtmProxyEvents dtmProxyEvents = this.DtmContainerFdt1.Events;
         dtmProxyEvents.DTMChannelFunctionChanged -= this.OnDtmChannelFunctionChanged;
         dtmProxyEvents.Disposed -= this.OnDtmDisposed;
      }
      #endregion

      #region Events Subscribe
      /// <summary>
      /// Skipped when the base has no container, so such a proxy raises no channel-function-changed
      /// events.
      /// </summary>
      private void SubscribeEvents()
      {
         if (this.DtmContainerFdt1 == null)
         {
            return;
         }

         MelmeNix.Runtime.IDtmProxyEvents dtmProxyEvents = this.DtmContainerFdt1.Events;
         dtmProxyEvents.DTMChannelFunctionChanged += this.OnDtmChannelFunctionChanged;
         dtmProxyEvents.Disposed += this.OnDtmDisposed;
      }

      /// <summary>
      /// The null checks on the readonly scanManager field are defensive; the constructor always
      /// assigns it.
      /// </summary>
      private void RegisterScan()
      {
         if (scanManager != null)
         {
            scanManager.RegisterScan();
         }
      }

      private void UnregisterScan()
      {
         if (scanManager != null)
         {
            scanManager.UnregisterScan();
         }
      }
      /// <summary>
      /// When the container is disposed first, the proxy detaches its handlers so the container no
      /// longer references it.
      /// </summary>
      private void OnDtmDisposed(object sender)
      {
         this.UnsubscribeEvents();
      }

      /// <summary>
      /// Forwards the function id and destination GUI tag with this proxy as sender instead of the
      /// container.
      /// </summary>
      private void OnDtmChannelFunctionChanged(object sender, string functionId, string destinationGuiTag)
      {
         this.proxyEvents.OnDtmChannelFunctionChanged(this, functionId, destinationGuiTag);
      }
      #endregion


      #endregion
   }
}
