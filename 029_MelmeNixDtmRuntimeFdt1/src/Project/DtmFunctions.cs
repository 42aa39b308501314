/*
 * Manages the user interfaces, dialogs and asynchronous operations of an FDT 1.x DTM on behalf of
 * the frame. Requests from the DTM to open or close controls, show dialogs or report state arrive
 * through the overridden callbacks. When a request names another DTM id, it is forwarded to that
 * DTM's container; otherwise it is handled here by creating ActiveX or application containers and
 * recording them in a locked list. Upload, download and function-invoke requests store a fresh
 * invoke id and an active flag before calling the DTM. The matching completion callbacks clear
 * that state, end the busy and progress state and raise container events.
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
using Ralronex.Fdt100;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using DtmContainerResources = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources;
using RuntimeFrameResources = MelmeNix.DtmRuntime.Fdt1.Resources.RuntimeFrameResources;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
	internal abstract class DtmFunctions : DtmStateMachineFdt1
	{
		/// <summary>
		/// Read once from settings in the constructor and passed to every ActiveX or application
		/// container this class creates.
		/// </summary>
		private readonly int dtmCloseUiRequestTimeout;

		// this list will hold the container of the UIs of the dtm (is mutable, but should be threadsave)
		private readonly List<DtmUserInterfaceContainerDescription> userInterfaceContainerList;

		/// <summary>
		/// Guards every lookup, snapshot, add and remove on the container list.
		/// HasOpenUserInterfaces reads Count without taking it.
		/// </summary>
		private readonly object userInterfaceContainerListLock;

		/// <summary>
		/// Resolved from the IoC container and may be null. Every use checks for null and falls
		/// back to a direct call on the current thread.
		/// </summary>
		private readonly ISynchronizationContext synchronizationContext;

		/// <summary>
		/// A new GUID is stored for each upload or download request. CancelOperationRequest passes
		/// it to the DTM, and a finish callback, a cancel or a failed request resets it to empty.
		/// </summary>
		private string invokeIdUploadDownload;
		/// <summary>
		/// Holds the function id of the last InvokeDtmFunction call, not an upload or download id.
		/// OnInvokedFunctionFinished reports it in the function-finished event.
		/// </summary>
		private string functionIdUploadDownload;
		/// <summary>
		/// GUID of the last invoked function. OnInvokedFunctionFinished raises its event only when
		/// the callback's invoke id equals this value.
		/// </summary>
		private string invokeIdFunction;
		/// <summary>
		/// Cached functions XML; an empty string means nothing is cached. It is cleared when the
		/// state goes from running back to configured.
		/// </summary>
		private string functionsCacheXml;
		private bool uploadDownloadIsActive;
		/// <summary>
		/// Set before InvokeFunctionRequest and cleared by OnInvokedFunctionFinished. If the
		/// completion callback already ran before the request returned, the flag is false and the
		/// busy state is not switched on.
		/// </summary>
		private bool functionInvokeIsActive;
		/// <summary>
		/// One-shot timer created by CloseDtmUserInterfaceRequest. It is disposed and set to null
		/// by CloseActiveXControl when it fires, or by Dispose.
		/// </summary>
		private Timer closeRequestTimer;
		/// <summary>
		/// Reset to empty in the constructor and again after every scan response.
		/// </summary>
		private string openedFunctionName;
		private bool scanIsActive;
		private bool dialogIsActive;

		/// <summary>
		/// Initializes a new instance of the DTMFunctions class.
		/// </summary>
		/// <param name="aspects">The DTM aspects.</param>
		protected DtmFunctions(IBaseAspects aspects)
			: base(aspects)
		{
			this.dtmCloseUiRequestTimeout = this.Settings.GetDtmCloseUiRequestTimeout();
			this.userInterfaceContainerList = new List<DtmUserInterfaceContainerDescription>();
			this.userInterfaceContainerListLock = new object();

			this.invokeIdFunction = string.Empty;
			this.functionIdUploadDownload = string.Empty;
			this.SetDtmScanActiveFlag(false);
			this.openedFunctionName = string.Empty;
			this.SetDtmUploadDownloadActiveFlag(false);
			this.invokeIdUploadDownload = string.Empty;
			this.functionsCacheXml = string.Empty;
			// The result can be null; all later uses test for that before posting.
			this.synchronizationContext = this.IocContainer.Resolve<ISynchronizationContext>(false);
		}

		public bool HasOpenUserInterfaces
		{
			// Reads the count outside the list lock, so the value is only a snapshot while other
			// threads add or remove containers.
			get { return this.userInterfaceContainerList.Count > 0; }
		}

		/// <summary>
		/// Gets a value indicating whether an upload or download operation is currently active.
		/// </summary>
		/// <value>true if an upload or download operation is currently active, false otherwise.</value>
		protected bool IsUploadOrDownloadActive
		{
			get { return this.uploadDownloadIsActive; }
		}

		private void SetDtmUploadDownloadActiveFlag(Boolean isActive)
		{
			this.uploadDownloadIsActive = isActive;
		}

		/// <summary>
		/// Gets a value indicating whether a scan is currently active.
		/// </summary>
		/// <value>true if a scan is currently active, false otherwise.</value>
		protected bool IsScanActive
		{
			get { return this.scanIsActive; }
		}

		private void SetDtmScanActiveFlag(Boolean isActive)
		{
			this.scanIsActive = isActive;
		}

		/// <summary>
		/// Gets a value indicating whether a userDialog result is currently required.
		/// </summary>
		/// <value>true if a user dialog is currently active, false otherwise.</value>
		public bool HasOpenUserDialog
		{
			get { return this.dialogIsActive; }
		}

		private void SetDtmUserDialogActiveFlag(Boolean isActive)
		{
			this.dialogIsActive = isActive;
		}

		/// <summary>
		/// Runs the base handling first, then finds the container by its description's invoke id.
		/// Unknown ids are ignored. A known container is notified, disposed and removed from the
		/// list; removal raises OnDtmUiClosed if the UI was marked open.
		/// </summary>
		public  override void OnApplicationClosed(string invokeId)
		{
			base.OnApplicationClosed(invokeId);
			
			DtmUserInterfaceContainerDescription userInterfaceContainerDescription = this.LookupDtmUserInterfaceContainerDescription(invokeId);
			if (userInterfaceContainerDescription == null)
				return;

			userInterfaceContainerDescription.UserInterfaceContainer.OnApplicationClosed();
			userInterfaceContainerDescription.UserInterfaceContainer.Dispose();
			this.RemoveDtmUserInterfaceContainerDescription(userInterfaceContainerDescription);
		}

		public override bool OpenDialogActiveXControlRequest(string invokingDtmId, string functionCallXml)
		{
			base.OpenDialogActiveXControlRequest(invokingDtmId, functionCallXml);
			// The id comparison ignores case. On a mismatch, the call is repeated on the container
			// of the invoking DTM, where the ids match and the request is handled locally. If
			// LoadDtmAndExecute reports that nothing ran, this instance handles the request
			// itself.
			if (!this.DtmId.Equals(invokingDtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				string logMessage = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OpenDialogActiveXControlRequest()", DtmData.DeviceTypeInfo.Name);
				this.LogEvent(LogEventTypeEnum.DEBUG, logMessage, new object[0]);
				FuncResult<bool> funcResult = this.DtmContainerManagerFdt1.LoadDtmAndExecute<bool>(GuidConverter.StringToGuid(invokingDtmId), (IDtmContainerFdt1 DtmContainer) => ((DtmFunctions)DtmContainer).OpenDialogActiveXControlRequest(invokingDtmId, functionCallXml));
				if (funcResult.Executed)
				{
					return funcResult.Value;
				}
			}

			// Passing true opens the interface as a dialog; OpenActiveXControlRequest passes
			// false.
			return this.OpenDtmUserInterfaceRequest(functionCallXml, true);
		}

		public override bool OpenChannelActiveXControlRequest(string channelPath, string functionCallXml)
		{
			base.OpenChannelActiveXControlRequest(channelPath, functionCallXml);
			// Opens the channel control non-modally; OpenDialogChannelActiveXControlRequest uses
			// the same routine with true.
			return this.OpenChannelActiveXControl(channelPath, functionCallXml, false);
		}

		public override bool OpenDialogChannelActiveXControlRequest(string channelPath, string functionCallXml)
		{
			base.OpenDialogChannelActiveXControlRequest(channelPath, functionCallXml);
			return this.OpenChannelActiveXControl(channelPath, functionCallXml, true);
		}

		public override bool OpenActiveXControlRequest(string invokingDtmId, string functionCallXml)
		{
			base.OpenActiveXControlRequest(invokingDtmId, functionCallXml);
			// Forwards to the invoking DTM the same way as OpenDialogActiveXControlRequest, but
			// opens a non-dialog window when handled here.
			if (!this.DtmId.Equals(invokingDtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				string logMessage = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OpenActiveXControlRequest()", DtmData.DeviceTypeInfo.Name);
				this.LogEvent(LogEventTypeEnum.DEBUG, logMessage, new object[0]);
				FuncResult<bool> funcResult = this.DtmContainerManagerFdt1.LoadDtmAndExecute<bool>(GuidConverter.StringToGuid(invokingDtmId), (IDtmContainerFdt1 dtmContainer) =>
				{
					return ((DtmFunctions)dtmContainer).OpenActiveXControlRequest(invokingDtmId, functionCallXml);
				});
				
				if (funcResult.Executed)
				{
					return funcResult.Value;
				}
			}

			return this.OpenDtmUserInterfaceRequest(functionCallXml, false);
		}

		public override bool CloseActiveXControlRequest(string invokeId)
		{
			base.CloseActiveXControlRequest(invokeId);
			// ActiveX and channel controls close through the same routine, because both are kept
			// as ActiveX containers in the list.
			return this.CloseDtmUserInterfaceRequest(invokeId);
		}

		public override bool CloseChannelActiveXControlRequest(string invokeId)
		{
			base.CloseChannelActiveXControlRequest(invokeId);
			return this.CloseDtmUserInterfaceRequest(invokeId);
		}

		public override string UserDialog(string invokingDtmId, string userDialogXml)
		{
			// The flag is raised before base handling and forwarding and cleared in the finally
			// block, so HasOpenUserDialog stays true for the whole call, including forwarded and
			// failing calls.
			this.SetDtmUserDialogActiveFlag(true);
			try
			{
				base.UserDialog(invokingDtmId, userDialogXml);
				// Same forwarding rule as the open requests: another DTM's dialog is shown by that
				// DTM's container, and its result string is returned unchanged.
				if (!this.DtmId.Equals(invokingDtmId, StringComparison.InvariantCultureIgnoreCase))
				{
					string logMessage = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "UserDialog()", DtmData.DeviceTypeInfo.Name);
					this.LogEvent(LogEventTypeEnum.DEBUG, logMessage, new object[0]);
					FuncResult<string> funcResult = this.DtmContainerManagerFdt1.LoadDtmAndExecute<string>(GuidConverter.StringToGuid(invokingDtmId), (IDtmContainerFdt1 DtmContainer) => ((DtmFunctions)DtmContainer).UserDialog(invokingDtmId, userDialogXml));
					if (funcResult.Executed)
					{
						return funcResult.Value;
					}
				}

				XmlNamespaceManager xmlNamespaceManager;
				// ValidateXmlData parses the request and supplies a namespace manager. Two more
				// prefixes are registered so the XPath queries below can resolve.
				XmlDocument xmlDocument = this.ValidateXmlData(userDialogXml, out xmlNamespaceManager);
				xmlNamespaceManager.AddNamespace(global::r.eq(-408427653), global::r.eq(-408435900));
				xmlNamespaceManager.AddNamespace(global::r.eq(-408424814), global::r.eq(-408424476));
				// The request must contain this message element. The cast and the following
				// GetAttributeNode call assume it was found.
				XmlElement messageElement = (XmlElement)xmlDocument.SelectSingleNode(global::r.eq(-408435860), xmlNamespaceManager);
				XmlAttribute attributeNode = messageElement.GetAttributeNode(global::r.eq(-408435828));
				// Missing attributes fall back to an Ok message type, Ok buttons and Button1 as
				// the default button. Present values go through Enum.Parse without ignoreCase, so
				// they must match an enum member name exactly or be numeric; anything else throws.
				DTMDialog.MessageTypeEnum messageType = (attributeNode == null) ? DTMDialog.MessageTypeEnum.Ok : ((DTMDialog.MessageTypeEnum)Enum.Parse(typeof(DTMDialog.MessageTypeEnum), attributeNode.Value));
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408435814));
				DTMDialog.MessageButtonsEnum messageButtons = (attributeNode == null) ? DTMDialog.MessageButtonsEnum.Ok : ((DTMDialog.MessageButtonsEnum)Enum.Parse(typeof(DTMDialog.MessageButtonsEnum), attributeNode.Value));
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408435787));
				DTMDialog.DefaultMessageButtonsEnum defaultMessageButtons = (attributeNode == null) ? DTMDialog.DefaultMessageButtonsEnum.Button1 : ((DTMDialog.DefaultMessageButtonsEnum)Enum.Parse(typeof(DTMDialog.DefaultMessageButtonsEnum), attributeNode.Value));
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408435776));
				// Each of the three help attributes is optional and becomes an empty string when
				// missing.
				string helpFile = ((attributeNode == null) ? string.Empty : attributeNode.Value);
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408435756));
				string helpKeyword = ((attributeNode == null) ? string.Empty : attributeNode.Value);
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408435739));
				string helpTopic = ((attributeNode == null) ? string.Empty : attributeNode.Value);
				List<string> lines = new List<string>();
				// Only element nodes that carry the text attribute add a line; other nodes are
				// skipped. For example, three line elements where the second lacks the attribute
				// produce two lines, joined below with Environment.NewLine.
				XmlNodeList xmlNodeList = messageElement.SelectNodes(global::r.eq(-408435725), xmlNamespaceManager);
				if (xmlNodeList != null && xmlNodeList.Count > 0)
				{
					foreach (XmlNode xmlNode in xmlNodeList)
					{
						XmlElement lineElement = xmlNode as XmlElement;
						if (lineElement != null)
						{
							attributeNode = lineElement.GetAttributeNode(global::r.eq(-408436223));
							if (attributeNode != null)
							{
								lines.Add(attributeNode.Value);
							}
						}
					}
				}

				string messageText = string.Join(System.Environment.NewLine, lines.ToArray());
				// Stays OK when no dialog is shown, so a disabled or headless run still returns a
				// complete answer.
				DTMDialog.ResultMessageEnum resultMessageType = DTMDialog.ResultMessageEnum.OK;
				// Two settings: whether dialogs may be shown at all, and the invocation-mode value
				// to report when no GUI dialog is displayed.
				bool showDialogEnabled = this.Settings.GetSetting(global::r.eq(-408436208), true);
				string userDialogInvocationMode = this.Settings.GetSetting(global::r.eq(-408436129), global::r.eq(-408436072));
				
				// The dialog is shown only if the setting allows it, an environment exists and it
				// exposes a GUI. Only then is the reported mode replaced and the user's choice
				// used as the result.
				if (showDialogEnabled && base.Environment != null)
				{
					// Access the EnvironmentGui callback interface
					// which must be available now!
					IEnvironmentGui environmentGui = base.Environment.EnvironmentGui;
					if (environmentGui != null)
					{
						userDialogInvocationMode = global::r.eq(-408436053);
						resultMessageType = environmentGui.ShowDialog(this.DtmId, messageText, helpFile, messageButtons, messageType, defaultMessageButtons, helpKeyword, helpTopic);
					}
				}

				// The result attribute is created if absent and always overwritten with the enum
				// name of the result.
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408436046));
				if (attributeNode == null)
				{
					attributeNode = messageElement.SetAttributeNode(global::r.eq(-408436046), string.Empty);
				}

				attributeNode.Value = resultMessageType.ToString();
				// The invocation-mode attribute is written the same way: created when missing,
				// then set.
				attributeNode = messageElement.GetAttributeNode(global::r.eq(-408436018));
				if (attributeNode == null)
				{
					attributeNode = messageElement.SetAttributeNode(global::r.eq(-408436018), string.Empty);
				}

				attributeNode.Value = userDialogInvocationMode;
				// Returns the caller's own dialog document with the two result attributes added,
				// not a new document.
				return xmlDocument.OuterXml;			
			}
			finally
			{
				this.SetDtmUserDialogActiveFlag(false);
				// Runs on every exit, including forwarding and exceptions, so the container
				// manager's DTM collection is put off after each dialog.
				if (this.DtmContainerManagerFdt1 != null)
				{
					this.DtmContainerManagerFdt1.PostponeDtmCollection();
				}
			}
		}

		public override void OnInvokedFunctionFinished(string invokeId, bool success)
		{
			base.OnInvokedFunctionFinished(invokeId, success);
			// Flag, busy state and progress are reset for any invoke id. Only the
			// function-finished event depends on the id matching the stored invoke id.
			this.functionInvokeIsActive = false;
			this.SetDtmBusyState(false);
			this.OnDtmProgressOperationStopped();
			if (this.invokeIdFunction == invokeId)
			{
				// The event carries the function id stored by InvokeDtmFunction and an empty
				// FunctionResult, because the callback supplies only a success flag.
				this.RaiseDtmFunctionFinishedEvent(this.functionIdUploadDownload, success, new Fdt.Dtm.Functions.FunctionResult());
			}
		}

		public override void OnStateChanged(string invokingDtmId, string state)
		{
			base.OnStateChanged(invokingDtmId, state);
			// Passes the DTM's state string on unchanged to listeners of this container.
			this.RaiseDtmStateChanged(state);
		}

		public override void OnUploadFinished(string invokeId, bool success)
		{
			base.OnUploadFinished(invokeId, success);
			// The upload and download handlers perform the same reset: end progress, clear the
			// active flag and invoke id, and drop the busy state. The event is raised last, after
			// the state is consistent. The incoming invoke id is not compared with the stored one.
			this.OnDtmProgressOperationStopped();
			this.SetDtmUploadDownloadActiveFlag(false);
			this.invokeIdUploadDownload = string.Empty;
			this.SetDtmBusyState(false);
			this.RaiseDtmUploadFinishedEvent(invokeId, success);
		}

		public override void OnDownloadFinished(string invokeId, bool success)
		{
			base.OnDownloadFinished(invokeId, success);
			// Same reset sequence as OnUploadFinished, followed by the download event.
			this.OnDtmProgressOperationStopped();
			this.SetDtmUploadDownloadActiveFlag(false);
			this.invokeIdUploadDownload = string.Empty;
			this.SetDtmBusyState(false);
			this.RaiseDtmDownloadFinishedEvent(invokeId, success);
		}

		public override void OnScanResponse(string invokeId, string response)
		{
			base.OnScanResponse(invokeId, response);
			// Both the scan flag and the opened function name are cleared before listeners run, so
			// a handler sees the scan as finished.
			this.SetDtmScanActiveFlag(false);
			this.openedFunctionName = string.Empty;
			try
			{
				// The handler is copied to a local before the null test so that an unsubscribe
				// between test and call cannot produce a null invocation. Handler exceptions are
				// logged, not passed back to the DTM.
				var scanResponse = ScanResponse;
				if (scanResponse != null)
					scanResponse(this, invokeId, response);
			}
			catch (Exception ex)
			{
				this.LogEvent(LogEventTypeEnum.ERROR, ex.Message, ex);
			}
		}

		public override void OnProgress(string invokeId, string title, short percent, bool show)
		{
			base.OnProgress(invokeId, title, percent, show);
			// Works on a snapshot of the list, so containers opened or closed during the loop do
			// not break the enumeration.
			ReadOnlyCollection<MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase> readOnlyCollection = this.GetUserInterfaceContainers();
			foreach (MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase dtmGuiContainerBase in readOnlyCollection)
			{
				dtmGuiContainerBase.OnProgress();
			}
		}

		/// <summary>
		/// Starts the ActiveX control of a channel, which is able to communicate with the DTM.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <param name="functionElement">The function data in XML format.</param>
		/// <param name="channel">The channel instance.</param>
		/// <param name="isDialog">Specifies if the ActiveX control should be displayed modal or not since this will influence the window behavior.</param>
		/// <param name="containerFlag">Passed to the ActiveX container.</param>
		/// <param name="containerArgument">Passed to the ActiveX container.</param>
		public void StartChannelActiveX(string functionId, XmlElement functionElement, IFdtChannel channel, bool isDialog, bool containerFlag, string containerArgument)
		{
			// Logs the function XML, or an empty string when no function element was supplied.
			string xmlString = ((functionElement == null) ? string.Empty : functionElement.OuterXml);
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions035, xmlString);
			string commDtmFunctionPath = string.Empty;
			string path = string.Empty;
			// Without a function element, a channel control defaults to a single instance.
			// OpenDtmUserInterface defaults to allowing multiple instances instead.
			bool allowMultipleInstances = false;
			bool isFunctionPathNode = false;
			if (functionElement != null)
			{
				XmlNamespaceManager xmlNamespaceManager = new XmlNamespaceManager(functionElement.OwnerDocument.NameTable);
				xmlNamespaceManager.AddNamespace(global::r.eq(-408427653), global::r.eq(-408436005));
				xmlNamespaceManager.AddNamespace(global::r.eq(-408424481), global::r.eq(-408424532));
				xmlNamespaceManager.AddNamespace(global::r.eq(-408424818), global::r.eq(-408424946));
				// The path comes from an attribute of a child element found by XPath; it stays
				// empty if the child or the attribute is missing.
				XmlElement xmlElement = (XmlElement)functionElement.SelectSingleNode(global::r.eq(-408436478), xmlNamespaceManager);
				if (xmlElement != null)
				{
					XmlAttribute attributeNode = xmlElement.GetAttributeNode(global::r.eq(-408425851));
					if (attributeNode != null)
					{
						path = attributeNode.Value;
					}
				}

				// The element name chooses both the default and the attribute to read. For
				// example, the matching name with no attribute gives true, another name with no
				// attribute gives false, and an attribute value "false" gives false.
				// XmlConvert.ToBoolean accepts only true, false, 1 or 0 and throws otherwise.
				allowMultipleInstances = functionElement.Name == global::r.eq(-408425958);
				XmlAttribute multipleInstancesAttribute = functionElement.GetAttributeNode(allowMultipleInstances ? global::r.eq(-408436440) : global::r.eq(-408436456));
				if (multipleInstancesAttribute != null)
				{
					allowMultipleInstances = XmlConvert.ToBoolean(multipleInstancesAttribute.Value);
				}

				// Also reports whether the path came from a path node, which the environment
				// window needs.
				commDtmFunctionPath = ExtractDtmFunctionPath(functionElement, xmlNamespaceManager, out isFunctionPathNode);
			}

			// The operation phase depends on the user and the DTM's supported FDT version. The
			// generated function-call XML is validated before it reaches the DTM; only the check
			// matters, and the parsed result is discarded.
			OperationPhaseEnum validOperationPhase = this.UserInformation.GetValidOperationPhase(base.DtmData.DeviceTypeInfo.SupportedFDTVersion);
			string functionCallXml = XmlFunctions.CreateFunctionCallXml(functionId, path, validOperationPhase);
			this.ValidateXmlData(functionCallXml, out XmlNamespaceManager functionCallNamespaceManager);
			// The channel must expose ActiveX information; otherwise the function is reported as
			// not supported. A null channel fails here too.
			IFdtChannelActiveXInformation fdtChannelActiveXInformation = channel as IFdtChannelActiveXInformation;
			if (fdtChannelActiveXInformation == null)
			{
				throw new DTMFunctionNotSupportedException(this, base.DtmId, DtmContainerResources.DTMFunctions036);
			}

			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions037, new object[0]);
			string programmaticId;
			try
			{
				// Any failure while asking the channel for the ProgId is wrapped in a DTMException
				// that keeps the original as inner exception.
				programmaticId = fdtChannelActiveXInformation.GetChannelActiveXProgId(functionCallXml);
			}
			catch (Exception ex)
			{
				throw new DTMException(this, base.DtmId, DtmContainerResources.DTMFunctions038, ex);
			}

			// Unlike the ProgId lookup, a missing environment or GUI is a frame error, raised as
			// RuntimeFrameException.
			if (base.Environment == null)
			{
				throw new RuntimeFrameException(this, DtmContainerResources.DTMFunctions005);
			}

			// Access the EnvironmentGui callback interface
			// which must be available now!
			IEnvironmentGui environmentGui = base.Environment.EnvironmentGui;
			if (environmentGui == null)
			{
				throw new RuntimeFrameException(this, DtmContainerResources.DTMFunctions033);
			}

			string logMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions040, programmaticId);
			this.LogEvent(LogEventTypeEnum.DEBUG, logMessage, new object[0]);
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions054, new object[0]);
			// The container receives the channel, so the control is hosted for that channel
			// instead of the DTM itself.
			MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer dtmActiveXContainer = new MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer(this, this.Fdt12XDtmObject, this.DtmData.DeviceTypeInfo, this.dtmCloseUiRequestTimeout, containerFlag, containerArgument, channel);
			// The container is registered before the window opens, which raises OnDtmUiOpening.
			// Every failure path below must remove it again.
			this.AddUserInterfaceContainerToList(functionId, dtmActiveXContainer);
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions043, new object[0]);
			IEnvironmentWindow environmentWindow;
			if (isDialog)
			{
				environmentWindow = environmentGui.OpenDialog(this.DtmId, commDtmFunctionPath, isFunctionPathNode, allowMultipleInstances, dtmActiveXContainer);
			}
			else
			{
				// Passes true for both flags that OpenDtmUserInterface computes from the default
				// function ids.
				environmentWindow = environmentGui.OpenWindow(this.DtmId, commDtmFunctionPath, functionId, true, true, isFunctionPathNode, allowMultipleInstances, dtmActiveXContainer);
			}

			// The inner catch closes the window only when starting the control fails. The outer
			// catch disposes and unregisters the container for any failure, including ShowModal,
			// and then rethrows.
			try
			{
				try
				{
					dtmActiveXContainer.StartActiveXControl(programmaticId, functionCallXml, environmentWindow, allowMultipleInstances);
				}
				catch (Exception)
				{
					environmentWindow.CloseWindow();
					throw;
				}
				if (isDialog)
				{
					dtmActiveXContainer.ShowModal();
				}
			}
			catch (Exception)
			{
				dtmActiveXContainer.Dispose();
				this.RemoveUserInterfaceContainerFromList(dtmActiveXContainer);
				throw;
			}
		}

		/// <summary>
		/// Gets the documentation XML as the result of the selected function id.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <returns>A document fragment according to XML schema FDT1_3_0_00_143.</returns>
		public string GetDocumentationXml(string functionId)
		{
			// A null id throws ArgumentNullException and an empty id throws ArgumentException,
			// both with the parameter name "as".
			if (string.IsNullOrEmpty(functionId))
			{
				if (functionId == null)
				{
					throw new ArgumentNullException("as", RuntimeFrameResources.ArgumentNullExceptionInvalidFunctionId);
				}
				
				throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidFunctionId, "as");
			}

			string logMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions045, functionId);
			this.LogEvent(LogEventTypeEnum.INFO, logMessage, new object[0]);
			// The DTM object must implement IDtmDocumentation; this is checked before any function
			// lookup.
			IDtmDocumentation dtmDocumentation = this.Fdt12XDtmObject as IDtmDocumentation;
			if (dtmDocumentation == null)
			{
				throw new DTMFunctionNotSupportedException(this, base.DtmId, DtmContainerResources.DtmFunctionNotSupportedExceptionGetDocumentationXml);
			}

			bool documentationAllowed = false;
			XmlElement xmlElement = null;
			try
			{
				// The element name decides the rule. One kind needs its flag attribute present and
				// true. The kind tested in StartChannelActiveX is allowed unless its attribute
				// says false. Any other name leaves documentation disallowed. Exceptions,
				// including bad boolean values, are logged at INFO level and swallowed.
				xmlElement = this.ExtractFunctionFromFunctionsXml(functionId);
				string name;
				if ((name = xmlElement.Name) != null)
				{
					if (!(name == global::r.eq(-408425933)))
					{
						if (name == global::r.eq(-408425958))
						{
							XmlAttribute attributeNode = xmlElement.GetAttributeNode(global::r.eq(-408425883));
							documentationAllowed = attributeNode == null || XmlConvert.ToBoolean(attributeNode.Value);
						}
					}
					else
					{
						XmlAttribute attributeNode = xmlElement.GetAttributeNode(global::r.eq(-408425899));
						documentationAllowed = attributeNode != null && XmlConvert.ToBoolean(attributeNode.Value);
					}
				}
			}
			catch (Exception ex)
			{
				string exceptionMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.ExceptionGetDocumentationXml, ex.Message);
				this.LogEvent(LogEventTypeEnum.INFO, exceptionMessage, new object[0]);
			}

			// Throws only if a function element was found and not allowed. For example, if
			// extraction throws, the element stays null and documentation is still built. If the
			// element is found but its attribute reads "false", the call throws.
			if (!documentationAllowed && xmlElement != null)
			{
				throw new InvalidOperationException(DtmContainerResources.InvalidOperationExceptionGetDocumentationXml);
			}

			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions046, new object[0]);
			DtmDocumentationBuilder dtmDocumentationBuilder = new DtmDocumentationBuilder(this);
			return dtmDocumentationBuilder.GetDocumentationXml(dtmDocumentation, functionId);
		}

		/// <summary>
		/// Removes the user interface container from the list of open interfaces.
		/// </summary>
		internal void RemoveUserInterfaceContainerFromList(MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase userInterfaceContainer)
		{
			// Null is rejected. A container that is not in the list is ignored, since it is
			// matched by reference.
			if (userInterfaceContainer == null)
			{
				throw new ArgumentNullException("userInterfaceContainer");
			}

			DtmUserInterfaceContainerDescription userInterfaceContainerDescription = this.LookupDtmUserInterfaceContainerDescription(userInterfaceContainer);
			if (userInterfaceContainerDescription != null)
			{
				this.RemoveDtmUserInterfaceContainerDescription(userInterfaceContainerDescription);
			}
		}

		protected override void Dispose(bool  disposing)
		{
			// Only the pending close timer is released here, and only when disposing.
			if (disposing && this.closeRequestTimer != null)
			{
				this.closeRequestTimer.Dispose();
				this.closeRequestTimer = null;
			}
		}

		/// <summary>
		/// Resets the cached functions when the state has changed from device ready to configured.
		/// </summary>
		protected override void BeforeStateTransitionFromRunningToConfigured()
		{
			// Clears the cached functions so the next GetDtmFunctions call asks the DTM again.
			this.ClearCachedFunctions();
		}

		/// <summary>
		/// Gets all the functions offered by the DTM.
		/// </summary>
		/// <param name="useCache">Indicates whether the cached functions may be returned.</param>
		/// <returns>The functions XML of the DTM.</returns>
		protected string GetDtmFunctions(bool useCache)
		{
			// Relies on the state enum's order: any state below Configured throws, marked as a
			// causal problem.
			if (this.DtmState < DTMStateMachineEnum.Configured)
			{
				InvalidDTMStateException ex = new InvalidDTMStateException(this, base.DtmId, this.ExternalDtmState, DtmContainerResources.DTMFunctions056);
				ex.IsCausalProblem = true;
				throw ex;
			}

			// The cache is used only when requested and non-empty, so an empty functions string
			// from the DTM is never served from cache.
			if (useCache && !string.IsNullOrEmpty(this.functionsCacheXml))
			{
				this.LogEvent(LogEventTypeEnum.TRACE, DtmContainerResources.DTMFunctions001, new object[0]);
				return this.functionsCacheXml;
			}

			// The operation-phase XML is built and validated before it is passed to GetFunctions.
			string operationPhaseXml = XmlFunctions.CreateFdtOperationPhaseXml(this.UserInformation.GetValidOperationPhase(this.DtmData.DeviceTypeInfo.SupportedFDTVersion));
			XmlNamespaceManager xmlNamespaceManager;
			this.ValidateXmlData(operationPhaseXml, out xmlNamespaceManager);
			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions039, new object[0]);
			string functions = this.Fdt12XDtmObject.GetFunctions(operationPhaseXml);
			try
			{
				// A response identical to the cached one is not parsed again; any other response
				// must be valid XML, and XmlException is wrapped in InvalidXMLException.
				if (!functions.Equals(this.functionsCacheXml))
				{
					this.ValidateXmlData(functions, out xmlNamespaceManager);
				}
			}
			catch (XmlException ex)
			{
				throw new InvalidXMLException(this, DtmContainerResources.DTMFunctions057, ex);
			}

			// The cache is refreshed even when useCache was false, so later cached calls see the
			// newest list.
			this.functionsCacheXml = functions;
			return this.functionsCacheXml;
		}

		/// <summary>
		/// Opens a new DTM user interface.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <param name="functionElement">The function data in XML format.</param>
		/// <param name="isDialog">Indicates whether the interface is a dialog box.</param>
		/// <param name="containerFlag">Passed to the ActiveX container.</param>
		/// <param name="containerArgument">Passed to the ActiveX container.</param>
		/// <returns>true if the interface was opened, false otherwise.</returns>
		protected virtual bool OpenDtmUserInterface(string functionId, XmlElement functionElement, bool isDialog, bool containerFlag, string containerArgument)
		{
			string xmlString = ((functionElement == null) ? string.Empty : functionElement.OuterXml);
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions002, xmlString);
			string commDtmFunctionPath = string.Empty;
			string path = string.Empty;
			// Without a function element the interface counts as modal and allows multiple
			// instances.
			bool userInterfaceModal = true;
			bool isFunctionPathNode = false;
			// flag to determine whether a function allows/disallows multiple instances
			bool allowMultipleInstances = true;
			if (functionElement != null)
			{
				XmlNamespaceManager xmlNamespaceManager = new XmlNamespaceManager(functionElement.OwnerDocument.NameTable);
				xmlNamespaceManager.AddNamespace(global::r.eq(-408427653), global::r.eq(-408436005));
				xmlNamespaceManager.AddNamespace(global::r.eq(-408424481), global::r.eq(-408424908));
				xmlNamespaceManager.AddNamespace(global::r.eq(-408424818), global::r.eq(-408424946));
				XmlElement xmlElement = (XmlElement)functionElement.SelectSingleNode(global::r.eq(-408436478), xmlNamespaceManager);
				if (xmlElement != null)
				{
					XmlAttribute attributeNode = xmlElement.GetAttributeNode(global::r.eq(-408425851));
					if (attributeNode != null)
					{
						path = attributeNode.Value;
					}
				}

				// Same naming rule as in StartChannelActiveX: the element name picks the default
				// and the attribute, and a present attribute overrides the default.
				bool isApplicationFunction = string.Equals(functionElement.Name, global::r.eq(-408425958));
				XmlAttribute attributeNode2 = functionElement.GetAttributeNode(isApplicationFunction ? global::r.eq(-408436440) : global::r.eq(-408436456));
				allowMultipleInstances = isApplicationFunction;
				if (attributeNode2 != null)
				{
					allowMultipleInstances = XmlConvert.ToBoolean(attributeNode2.Value);
				}

				commDtmFunctionPath = ExtractDtmFunctionPath(functionElement, xmlNamespaceManager, out isFunctionPathNode);
				// search for modal / reduced
				XmlElement modalElement = functionElement.SelectSingleNode(global::r.eq(-408436361), xmlNamespaceManager) as XmlElement;
				if (modalElement != null)
				{
					attributeNode2 = modalElement.GetAttributeNode(global::r.eq(-408425561));
					if (attributeNode2 != null)
					{
						userInterfaceModal = XmlConvert.ToBoolean(attributeNode2.Value);
					}
				}
			}

			// a non modal user interface of this function which is already open only gets the focus
			if (!userInterfaceModal)
			{
				// Only non-modal interfaces are reused, matched by exact function id. The first
				// open container for that function gets focus and the call reports success without
				// contacting the DTM. Modal requests always open a new container.
				DtmUserInterfaceContainerDescription userInterfaceContainerDescription = this.LookupDtmUserInterfaceContainerDescriptionByFunctionId(functionId);
				if (userInterfaceContainerDescription != null)
				{
					userInterfaceContainerDescription.UserInterfaceContainer.RequestFocus();
					return true;
				}
			}

			OperationPhaseEnum validOperationPhase = this.UserInformation.GetValidOperationPhase(base.DtmData.DeviceTypeInfo.SupportedFDTVersion);
			string functionCallXml = XmlFunctions.CreateFunctionCallXml(functionId, path, validOperationPhase);
			XmlNamespaceManager functionCallNamespaceManager;
			this.ValidateXmlData(functionCallXml, out functionCallNamespaceManager);
			
			// Now: Test what mechanism to use to open an FDT 1.2.x DTM.
			string programmaticID = string.Empty;
			// ProgId lookup failures are only logged, and the ProgId then stays empty, which
			// selects the application path below.
			IDtmActiveXInformation dTMActiveXInformation = Fdt12XDtmObject as IDtmActiveXInformation;
			if (dTMActiveXInformation != null)
			{
				this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions041, new object[0]);                        

				try
				{
					programmaticID = dTMActiveXInformation.GetActiveXProgId(functionCallXml);
					string logMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions040, programmaticID);
					this.LogEvent(LogEventTypeEnum.DEBUG, logMessage, new object[0]);
				}
				catch (Exception ex)
				{
					this.LogEvent(LogEventTypeEnum.ERROR, DtmContainerResources.DTMFunctions042, ex.Message);
				}
            }

			// With an empty ProgId the DTM must implement IDtmApplication. Otherwise the COM
			// environment is validated, which can throw its own error, and then the function is
			// reported as not supported.
			if (string.IsNullOrEmpty(programmaticID))
			{
				// Either this is not an FDT 1.2.x DTM, or no programmatic ID was returned.
				if (!(Fdt12XDtmObject is IDtmApplication))
				{
					// check to see what interfaces are missing.
					ComEnvironmentValidator.ValidateFdt100Component();
					throw new DTMFunctionNotSupportedException(this, base.DtmId, DtmContainerResources.DTMFunctions012);
				}

				this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions055, new object[0]);
				// The application container is registered before starting; if starting throws, it
				// is disposed and unregistered before the exception is passed on.
				MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmApplicationContainer dtmApplicationContainer = new MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmApplicationContainer(this, this.Fdt12XDtmObject, this.DtmData.DeviceTypeInfo, this.dtmCloseUiRequestTimeout);
				this.AddUserInterfaceContainerToList(functionId, dtmApplicationContainer);
				try
				{
					dtmApplicationContainer.StartDtmApplication(functionCallXml, commDtmFunctionPath);
				}
				catch (Exception)
				{
					dtmApplicationContainer.Dispose();
					this.RemoveUserInterfaceContainerFromList(dtmApplicationContainer);
					throw;
				}

				// The application path never needs the environment GUI and returns true once the
				// application has started.
				return true;
			}

			if (base.Environment == null)
			{
				throw new RuntimeFrameException(this, DtmContainerResources.DTMFunctions005);
			}

			// Access the EnvironmentGui callback interface
			// which must be available now!
			IEnvironmentGui environmentGui = base.Environment.EnvironmentGui;
			if (environmentGui == null)
			{
				throw new RuntimeFrameException(this, DtmContainerResources.DTMFunctions033);
			}
	
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions054, new object[0]);
			// A null channel makes this container host the DTM's own control rather than a channel
			// control.
			MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer dtmActiveXContainer = new MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer(this, this.Fdt12XDtmObject, this.DtmData.DeviceTypeInfo, this.dtmCloseUiRequestTimeout, containerFlag, containerArgument, null);
			this.AddUserInterfaceContainerToList(functionId, dtmActiveXContainer);
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions043, new object[0]);
			IEnvironmentWindowCallbackFdt1 environmentWindowCallbackFdt = dtmActiveXContainer;
			IEnvironmentWindow environmentWindow;
			if (isDialog)
			{			
				environmentWindow = environmentGui.OpenDialog(this.DtmId, commDtmFunctionPath, isFunctionPathNode, allowMultipleInstances, environmentWindowCallbackFdt);
			}
			else
			{
				// This setting is logged when enabled and passed to both default-function-id
				// lookups.
				bool doNotDetectOptionalDefaultFunctionId = this.Settings.GetSetting(global::r.eq(-408420734), false);
				
				if (doNotDetectOptionalDefaultFunctionId)
				{
					this.LogEvent(LogEventTypeEnum.INFO, global::r.eq(-408420634), new object[0]);
				}

				// Uses the cached functions XML, or fetches it when the cache is empty. For
				// example, with offline default F1 and online default F2, opening F1 sets the
				// first flag true and the second false; opening F3 leaves both false.
				string defaultFunctions = this.GetDtmFunctions(true);
				string offlineDefaultFunctionId = XmlFunctions.GetDefaultFunctionId(defaultFunctions, false, doNotDetectOptionalDefaultFunctionId);
				string onlineDefaultFunctionId = XmlFunctions.GetDefaultFunctionId(defaultFunctions, true, doNotDetectOptionalDefaultFunctionId);
				bool setWindowNoGoto = offlineDefaultFunctionId == functionId;
				bool setWindowNoHelp = onlineDefaultFunctionId == functionId;
				environmentWindow = environmentGui.OpenWindow(this.DtmId, commDtmFunctionPath, functionId, setWindowNoGoto, setWindowNoHelp, isFunctionPathNode, allowMultipleInstances, environmentWindowCallbackFdt);
			}
		
			// When the environment returns no window, IsUiOpen is cleared first so that removal
			// does not raise OnDtmUiClosed for a UI that never opened; the call then returns
			// false.
			if (environmentWindow == null)
			{
				DtmUserInterfaceContainerDescription userInterfaceContainerDescription = this.LookupDtmUserInterfaceContainerDescription(dtmActiveXContainer);
				if (userInterfaceContainerDescription != null)
				{
					userInterfaceContainerDescription.IsUiOpen = false;
				}

				this.RemoveUserInterfaceContainerFromList(dtmActiveXContainer);
				return false;
			}

			// Same cleanup as in StartChannelActiveX: close the window if the control fails to
			// start, then dispose and unregister the container on any failure.
			try
			{
				try
				{
					dtmActiveXContainer.StartActiveXControl(programmaticID, functionCallXml, environmentWindow, allowMultipleInstances);
				}
				catch (Exception)
				{
					environmentWindow.CloseWindow();
					throw;
				}
				if (isDialog)
				{
					dtmActiveXContainer.ShowModal();
				}
			}
			catch (Exception)
			{
				dtmActiveXContainer.Dispose();
				this.RemoveUserInterfaceContainerFromList(dtmActiveXContainer);
				throw;
			}
			return true;
		}

		/// <summary>
		/// Invokes the specified DTM function.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <param name="functionElement">The function data in XML format.</param>
		protected void InvokeDtmFunction(string functionId, XmlElement functionElement)
		{
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions003, new object[0]);
			// The function element must not be null, because its owner document supplies the name
			// table. The path is the value of the node the XPath selects, or empty if none is
			// found.
			XmlNamespaceManager xmlNamespaceManager = new XmlNamespaceManager(functionElement.OwnerDocument.NameTable);
			xmlNamespaceManager.AddNamespace(global::r.eq(-408424818), global::r.eq(-408424946));
			XmlNode xmlNode = functionElement.SelectSingleNode(global::r.eq(-408436347), xmlNamespaceManager);
			string path = ((xmlNode != null) ? xmlNode.Value : string.Empty);
			OperationPhaseEnum validOperationPhase = this.UserInformation.GetValidOperationPhase(base.DtmData.DeviceTypeInfo.SupportedFDTVersion);
			string functionCallXml = XmlFunctions.CreateFunctionCallXml(functionId, path, validOperationPhase);
			XmlNamespaceManager functionCallNamespaceManager;
			this.ValidateXmlData(functionCallXml, out functionCallNamespaceManager);
			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions006, new object[0]);
			// Function id, active flag and a new invoke id are stored before the call. A
			// completion callback arriving during InvokeFunctionRequest can then match the id and
			// clear the flag.
			this.functionInvokeIsActive = true;
			this.functionIdUploadDownload = functionId;
			this.invokeIdFunction = Guid.NewGuid().ToString();
			bool requestAccepted;
			try
			{
				this.OnDtmProgressOperationStarted();
				requestAccepted = this.Fdt12XDtmObject.InvokeFunctionRequest(this.invokeIdFunction, functionCallXml);
			}
			catch (Exception ex)
			{
				this.OnDtmProgressOperationStopped();
				this.functionInvokeIsActive = false;
				throw new DTMException(this, base.DtmId, DtmContainerResources.DTMFunctions008, ex);
			}

			if (!requestAccepted)
			{
				this.OnDtmProgressOperationStopped();
				this.functionInvokeIsActive = false;
				throw new DTMException(this, base.DtmId, DtmContainerResources.DTMFunctions007);
			}
			// The busy state is set only if the completion callback has not already cleared the
			// flag.
			if (this.functionInvokeIsActive)
			{
				this.SetDtmBusyState(true);
			}
		}

		/// <summary>
		/// Browses to the specified DTM file.
		/// </summary>
		/// <param name="documentUri">The URL in Uri format.</param>
		/// <param name="parameters">The parameters in XML format according to XML schema FDT1_3_0_00_146.</param>
		protected void OpenDtmDocument(string documentUri, XmlElement parameters)
		{
			// The parameters are used only for logging here and must not be null.
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions004, parameters.OuterXml);
			string path = documentUri;
			string arguments = string.Empty;
			// Splits at the first semicolon only. For example, C:\d\a.pdf;page=2 gives path
			// C:\d\a.pdf and arguments page=2. The arguments appear only in the error message and
			// are not passed to the started process.
			if (documentUri.IndexOf(';') >= 0)
			{
				string[] parts = documentUri.Split(new char[] { ';' }, 2);
				path = parts[0];
				if (parts.Length > 1)
				{
					arguments = parts[1];
				}
			}

			bool isHttp = path.StartsWith(Uri.UriSchemeHttp + Uri.SchemeDelimiter, StringComparison.OrdinalIgnoreCase);
			bool isHttps = path.StartsWith(Uri.UriSchemeHttps + Uri.SchemeDelimiter, StringComparison.OrdinalIgnoreCase);
			bool isFile = path.StartsWith(Uri.UriSchemeFile + Uri.SchemeDelimiter, StringComparison.OrdinalIgnoreCase);
			// HTTP and HTTPS addresses are handed to the shell unchecked. Both file URIs and plain
			// paths must name an existing file.
			if (!isHttp && !isHttps)
			{
				if (isFile)
				{
					try
					{
						path = new Uri(path).LocalPath;
						// A local path that starts with exactly one separator gets a second one in
						// front. For example, \server\share\a.pdf becomes \\server\share\a.pdf.
						// Paths of two characters or fewer are left as they are.
						if (path.Length > 2)
						{
							char firstChar = path[0];
							char secondChar = path[1];
							if ((firstChar == Path.DirectorySeparatorChar || firstChar == Path.AltDirectorySeparatorChar) && secondChar != Path.DirectorySeparatorChar && secondChar != Path.AltDirectorySeparatorChar)
							{
								path = firstChar.ToString() + path;
							}
						}

						// Forward slashes are normalized to the platform separator before the
						// existence check.
						path = path.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar);
					}
					catch (Exception ex)
					{
						string invalidPathMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions010, path);
						throw new DTMException(this, base.DtmId, invalidPathMessage, ex);
					}
				}

				if (!File.Exists(path))
				{
					string missingFileMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions010, path);
					throw new DTMException(this, base.DtmId, missingFileMessage);
				}
			}

			try
			{
				// UseShellExecute lets the shell pick the program registered for the file or URL.
				// The process is started through the base class, and failures are wrapped with
				// path and arguments.
				ProcessStartInfo processStartInfo = new ProcessStartInfo(path){ UseShellExecute = true};
				base.StartChildProcess(processStartInfo);
			}
			catch (Exception ex)
			{
				string startFailedMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions009, path, arguments);
				throw new DTMException(this, base.DtmId, startFailedMessage, ex);
			}
		}

		/// <summary>
		/// Closes all open user interfaces.
		/// </summary>
		/// <param name="force">Indicates whether the close request is forced or not.</param>
		/// <param name="suppressExceptions">Indicates whether exceptions should be suppressed.</param>
		protected virtual void CloseAllOpenedUserInterfaces(bool force, bool suppressExceptions)
		{
			// Iterates a snapshot, so containers may be removed from the list while they close
			// without breaking the loop.
			ReadOnlyCollection<MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase> readOnlyCollection = this.GetUserInterfaceContainers();
			if (readOnlyCollection.Count > 0)
			{
				this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions044, new object[0]);
			}

			foreach (MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase dtmGuiContainerBase in readOnlyCollection)
			{
				// Null or disposed containers are skipped. ActiveX containers receive both flags;
				// application containers receive only force. An exception from one container ends
				// the loop and reaches the caller.
				if (dtmGuiContainerBase != null && !dtmGuiContainerBase.IsDisposed)
				{
					try
					{
						MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer dtmActiveXContainer = dtmGuiContainerBase as MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer;
						if (dtmActiveXContainer != null)
						{
							// Close forced the open DTM
							dtmActiveXContainer.CloseRequest(force, suppressExceptions);
						}
						MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmApplicationContainer dtmApplicationContainer = dtmGuiContainerBase as MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmApplicationContainer;
						if (dtmApplicationContainer != null)
						{
							dtmApplicationContainer.ExitApplication(force);
						}
					}
					catch (DTMActiveXDisposeException)
					{
						// DTMActiveXDisposeExceptions should not be hidden since they produce memory read errors
						throw;
					}
				}
			}
		}

		/// <summary>
		/// Invokes the asynchronous upload parameter request function.
		/// </summary>
		protected void UploadParameterRequest()
		{
			// The flag is cleared first, so an unsupported DTM leaves it false when the exception
			// is thrown.
			this.uploadDownloadIsActive = false;
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions016, new object[0]);
			IDtmOnlineParameter dtmOnlineParameter = this.Fdt12XDtmObject as IDtmOnlineParameter;
			if (dtmOnlineParameter == null)
			{
				throw new DTMFunctionNotSupportedException(this, base.DtmId, DtmContainerResources.DTMFunctions013);
			}

			// Flag and a new GUID invoke id are set before the request, so OnUploadFinished or
			// CancelOperationRequest can act on them during the call.
			this.uploadDownloadIsActive = true;
			this.invokeIdUploadDownload = Guid.NewGuid().ToString();
			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions047, new object[0]);
			try
			{
				bool requestAccepted = false;
				try
				{
					this.OnDtmProgressOperationStarted();
					// The second argument is a fixed value from the string table, the same one
					// used for downloads.
					requestAccepted = dtmOnlineParameter.UploadRequest(this.invokeIdUploadDownload, global::r.eq(-408420740));
				}
				catch (Exception ex)
				{
					this.OnDtmProgressOperationStopped();
					throw new DTMUploadParameterException(this, base.DtmId, DtmContainerResources.DTMFunctions014, ex);
				}
				
				// A false return is a failure like an exception: progress is stopped and
				// DTMUploadParameterException is raised.
				if (!requestAccepted)
				{
					this.OnDtmProgressOperationStopped();
					throw new DTMUploadParameterException(this, base.DtmId, DtmContainerResources.UploadRequestReturnedFalse);
				}
			
				// Busy is set only if OnUploadFinished has not already cleared the flag while the
				// request was running.
				if (this.uploadDownloadIsActive)
				{
					this.SetDtmBusyState(true);
				}				
			}
			catch (Exception)
			{
				// Every failure inside the request block resets the invoke id and flag before
				// rethrowing, so no stale upload stays recorded.
				this.invokeIdUploadDownload = string.Empty;
				this.uploadDownloadIsActive = false;
				throw;
			}
		}

		/// <summary>
		/// Invokes the asynchronous download parameter request function.
		/// </summary>
		protected void DownloadParameterRequest()
		{
			// Same sequence as UploadParameterRequest, using DownloadRequest and download-specific
			// exceptions and log messages.
			this.uploadDownloadIsActive = false;
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions017, new object[0]);
			IDtmOnlineParameter dtmOnlineParameter = this.Fdt12XDtmObject as IDtmOnlineParameter;
			if (dtmOnlineParameter == null)
			{
				throw new DTMFunctionNotSupportedException(this, base.DtmId, DtmContainerResources.DTMFunctions013);
			}

			this.uploadDownloadIsActive = true;
			this.invokeIdUploadDownload = Guid.NewGuid().ToString();
			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions048, new object[0]);
			try
			{
				bool requestAccepted;
				try
				{
					this.OnDtmProgressOperationStarted();
					requestAccepted = dtmOnlineParameter.DownloadRequest(this.invokeIdUploadDownload, global::r.eq(-408420740));
				}
				catch (Exception ex)
				{
					this.OnDtmProgressOperationStopped();
					throw new DTMDownloadParameterException(this, base.DtmId, DtmContainerResources.DTMFunctions015, ex);
				}
				if (!requestAccepted)
				{
					this.OnDtmProgressOperationStopped();
					throw new DTMDownloadParameterException(this, base.DtmId, DtmContainerResources.DownloadRequestReturnedFalse);
				}
			
				// Busy is set only if OnDownloadFinished has not already cleared the flag.
				if (this.uploadDownloadIsActive)
				{
					this.SetDtmBusyState(true);
				}				
			}
			catch (Exception)
			{
				// Any failure resets the invoke id and flag before rethrowing.
				this.invokeIdUploadDownload = string.Empty;
				this.uploadDownloadIsActive = false;
				throw;
			}
		}

		/// <summary>
		/// Invokes the cancel operation function.
		/// </summary>
		/// <returns>true if canceling was possible, false otherwise.</returns>
		protected bool CancelOperationRequest()
		{
			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions018, new object[0]);
			IDtmOnlineParameter dtmOnlineParameter = this.Fdt12XDtmObject as IDtmOnlineParameter;
			if (dtmOnlineParameter == null)
			{
				throw new DTMFunctionNotSupportedException(this, base.DtmId, DtmContainerResources.DTMFunctions013);
			}

			this.LogEvent(LogEventTypeEnum.DEBUG, DtmContainerResources.DTMFunctions049, new object[0]);
			// Passes only the upload or download invoke id, which is empty when none is running.
			// On refusal it logs and returns false and leaves all state unchanged.
			if (!dtmOnlineParameter.CancelAction(this.invokeIdUploadDownload))
			{
				this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions020, new object[0]);
				return false;
			}

			this.LogEvent(LogEventTypeEnum.INFO, DtmContainerResources.DTMFunctions019, new object[0]);
			// A successful cancel performs the same reset as the finish callbacks, but raises no
			// finished event.
			this.uploadDownloadIsActive = false;
			this.invokeIdUploadDownload = string.Empty;
			this.SetDtmBusyState(false);
			this.OnDtmProgressOperationStopped();
			return true;
		}

		/// <summary>
		/// Raises the DtmUploadFinished event and handles exceptions.
		/// </summary>
		protected void RaiseDtmUploadFinishedEvent(string invokeId, bool success)
		{
			// When the setting is on and a synchronization context exists, the event is posted
			// asynchronously and this method returns before listeners run. Otherwise listeners run
			// synchronously on the calling thread.
			bool consumeDTMCallback = base.Settings.GetSetting(global::r.eq(-408436282), false);
			bool DTMEventArgResult = success;
			if (consumeDTMCallback && synchronizationContext != null)
			{
				// Posting the operation to the sync context will ensure it executes on the main thread
				// (if the caller of this method is the main thread).
				synchronizationContext.Post(() =>
				{
					this._dtmContainerEvents.OnDtmUploadFinished(this, base.DtmId, DTMEventArgResult);
				});
			}
			else
			{
				this._dtmContainerEvents.OnDtmUploadFinished(this, base.DtmId, DTMEventArgResult);
			}
		}

		/// <summary>
		/// Raises the DtmDownloadFinished event and handles exceptions.
		/// </summary>
		protected void RaiseDtmDownloadFinishedEvent(string invokeId, bool success)
		{
			// Same dispatch rule as RaiseDtmUploadFinishedEvent, for the download event.
			bool consumeDTMCallback = base.Settings.GetSetting(global::r.eq(-408436282), false);
			bool DTMEventArgResult = success;
			if (consumeDTMCallback && synchronizationContext != null)
			{
				// Posting the operation to the sync context will ensure it executes on the main thread
				// (if the caller of this method is the main thread).
				synchronizationContext.Post(() =>
				{
					this._dtmContainerEvents.OnDtmDownloadFinished(this, base.DtmId, DTMEventArgResult);
				});
			}
			else
			{
				this._dtmContainerEvents.OnDtmDownloadFinished(this, base.DtmId, DTMEventArgResult);
			}
		}

		/// <summary>
		/// Raises the DtmFunctionFinished event and handles exceptions.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <param name="success">True if finished successfully.</param>
		/// <param name="functionResult">The function result.</param>
		protected virtual void RaiseDtmFunctionFinishedEvent(string functionId, bool success, Fdt.Dtm.Functions.FunctionResult functionResult)
		{
			// Same dispatch rule; the function id and result are captured by the posted delegate.
			bool consumeDTMCallback = base.Settings.GetSetting(global::r.eq(-408436282), false);
			bool  DTMEventArgResult = success;
			if (consumeDTMCallback && synchronizationContext != null)
			{
				// Posting the operation to the sync context will ensure it executes on the main thread
				// (if the caller of this method is the main thread).
				synchronizationContext.Post(() =>
				{
					this._dtmContainerEvents.OnDtmFunctionFinished(this, base.DtmId, functionId, DTMEventArgResult, functionResult);
				});
			}
			else
			{
				this._dtmContainerEvents.OnDtmFunctionFinished(this, base.DtmId, functionId, DTMEventArgResult, functionResult);
			}
		}

		/// <summary>
		/// Extracts the function id for the function call.
		/// </summary>
		protected string ExtractFunctionIdFromFunctionCall(string functionCallXml)
		{
			XmlNamespaceManager xmlNamespaceManager;
			// Parses the function-call XML and returns the value of the node the XPath selects, or
			// null when it is absent. Callers treat null as a request they cannot serve.
			XmlDocument xmlDocument = this.ValidateXmlData(functionCallXml, out xmlNamespaceManager);
			xmlNamespaceManager.AddNamespace(global::r.eq(-408427653), global::r.eq(-408436005));
			xmlNamespaceManager.AddNamespace(global::r.eq(-408436727), global::r.eq(-408424908));
			XmlNode xmlNode = xmlDocument.SelectSingleNode(global::r.eq(-408436710), xmlNamespaceManager);
			if (xmlNode == null)
			{
				return null;
			}

			return xmlNode.Value;
		}

		/// <summary>
		/// Clears the cached functions.
		/// </summary>
		protected void ClearCachedFunctions()
		{
			// Resetting to empty makes GetDtmFunctions query the DTM again, even when useCache is
			// true.
			this.functionsCacheXml = string.Empty;
		}

		/// <summary>
		/// Extracts the function XML from the functions XML.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <returns>An XmlElement holding the function XML.</returns>
		protected abstract XmlElement ExtractFunctionFromFunctionsXml(string functionId);

		private static string ExtractDtmFunctionPath(XmlElement functionElement, XmlNamespaceManager xmlNamespaceManager, out bool isFunctionPathNode)
		{
			// Priority order: a path node's value, even if empty, sets the flag to true. Otherwise
			// the first attribute is used if non-empty, then the second attribute even if empty,
			// and finally an empty string. For example, an element with an empty first attribute
			// and a second attribute X returns X with the flag false.
			XmlNode xmlNode = functionElement.SelectSingleNode(global::r.eq(-408436347), xmlNamespaceManager);
			if (xmlNode != null)
			{
				string value = xmlNode.Value;
				isFunctionPathNode = true;
				return value;
			}

			isFunctionPathNode = false;
			XmlAttribute attributeNode = functionElement.GetAttributeNode(global::r.eq(-408425607));
			if (attributeNode != null)
			{
				string value = attributeNode.Value;
				if (!string.IsNullOrEmpty(value))
				{
					return value;
				}
			}
			
			XmlAttribute attributeNode3 = functionElement.GetAttributeNode(global::r.eq(-408425502));
			if (attributeNode3 != null)
			{
				return attributeNode3.Value;
			}

			return string.Empty;
		}

		private XmlElement GetFunctionElementForFunctionId(string functionId)
		{
			XmlElement xmlElement;
			try
			{
				// Any lookup exception becomes null, so callers open the interface with the
				// default modality and instance settings.
				xmlElement = this.ExtractFunctionFromFunctionsXml(functionId);
			}
			catch
			{
				xmlElement = null;
			}
			return xmlElement;
		}

		private bool OpenDtmUserInterfaceRequest(string functionCallXml, bool isDialog)
		{
			// Returns false without opening anything when the function id cannot be read. The
			// container flag and argument are always false and empty for DTM-initiated opens.
			string functionId = this.ExtractFunctionIdFromFunctionCall(functionCallXml);
			if (functionId == null)
			{
				return false;
			}
			XmlElement xmlElement = this.GetFunctionElementForFunctionId(functionId);
			return this.OpenDtmUserInterface(functionId, xmlElement, isDialog, false, string.Empty);
		}

		private bool CloseDtmUserInterfaceRequest(string invokeId)
		{
			// Only ActiveX containers whose invoke id matches, ignoring case, are considered. A
			// match without a control, or one that refuses the close request, makes the result
			// false. If nothing matches, the result is still true.
			foreach (MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase dtmGuiContainerBase in this.GetUserInterfaceContainers())
			{
				MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer dtmActiveXContainer = dtmGuiContainerBase as MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmActiveXContainer;
				if (dtmActiveXContainer != null && string.Compare(dtmGuiContainerBase.InvokeId, invokeId, StringComparison.OrdinalIgnoreCase) == 0)
				{
					if (!dtmActiveXContainer.HasActiveXControl)
					{
						return false;
					}
					if (!dtmActiveXContainer.OnDtmCloseRequest())
					{
						return false;
					}
					TimerCallback timerCallback = CloseActiveXControl;
					// Due time 1 ms and period -1 mean a single deferred run on a thread-pool
					// thread, so the close happens after this request has returned to the DTM.
					this.closeRequestTimer = new Timer(timerCallback, dtmActiveXContainer, 1, -1);
				}
			}
			return true;
		}

		private void CloseActiveXControl(object state)
		{
			// The timer has fired once and is no longer needed, so it is released first.
			if (this.closeRequestTimer != null)
			{
				this.closeRequestTimer.Dispose();
				this.closeRequestTimer = null;
			}

			// the close has to be executed in the STA, it may be triggered by messages received from the native C++ Messagebox
			IEnvironmentWindowCallbackFdt1 environmentWindowCallbackFdt = (IEnvironmentWindowCallbackFdt1)state;
			try
			{               
				// Without access to the synchronization context, the close is posted to it.
				// Otherwise it runs directly. The close is never forced and asks for exceptions to
				// be suppressed.
				if ((this.synchronizationContext != null) && (!this.synchronizationContext.HasAccess))
				{
					this.synchronizationContext.Post(() =>
					{
						environmentWindowCallbackFdt.CloseRequest(false, true);
					});
				}
				else
				{
					environmentWindowCallbackFdt.CloseRequest(false, true);
				}
			}
			catch
			{
				// Failures are logged as a warning and never reach the timer thread.
				this.LogEvent(LogEventTypeEnum.WARNING, DtmContainerResources.DTMActiveXContainer016, new object[0]);
			}
		}

		private bool OpenChannelActiveXControl(string channelPath, string functionCallXml, bool isDialog)
		{
			string functionId = this.ExtractFunctionIdFromFunctionCall(functionCallXml);
			if (functionId == null)
			{
				return false;
			}
			try
			{
				// Part 0 of the channel path is the owning DTM's id and part 1 is the channel id.
				// The proxy is opened only for the lookup and disposed by the using block after
				// the control has started.
				string dtmId = XmlFunctions.RetrievePartFromChannelPath(channelPath, 0);
				using (IDTMProxy dtmproxy = this.DtmContainerManagerFdt1.GetDtmListItem(GuidConverter.StringToGuid(dtmId)).OpenDTM())
				{
					string channelId = XmlFunctions.RetrievePartFromChannelPath(channelPath, 1);
					IFDT12xCommChannelProxy fdt12xCommChannelProxy = (IFDT12xCommChannelProxy)dtmproxy.GetCommChannelByChannelId(channelId);
					XmlElement xmlElement = this.GetFunctionElementForFunctionId(functionId);
					// A channel object that is not an IFdtChannel arrives as null, and
					// StartChannelActiveX then throws as unsupported.
					this.StartChannelActiveX(functionId, xmlElement, fdt12xCommChannelProxy.FDTChannel as IFdtChannel, isDialog, false, string.Empty);
					return true;
				}
			}
			catch (Exception ex)
			{
				// Every failure, including unknown DTMs, channels, failed casts or start errors,
				// is logged at ERROR level and reported as false.
				string logMessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMFunctions034, global::r.eq(-408420431), ex.Message);
				this.LogEvent(LogEventTypeEnum.ERROR, logMessage, new object[] {ex});
			}
			return false;
		}

		/// <summary>
		/// Looks up the user interface container description which has the specified invoke id.
		/// </summary>
		/// <param name="invokeId">The invoke id.</param>
		/// <returns>The matching user interface container description or null.</returns>
		private DtmUserInterfaceContainerDescription LookupDtmUserInterfaceContainerDescription(string invokeId)
		{
			lock (this.userInterfaceContainerListLock)
			{
				// Compares the description's invoke id, ignoring case; with duplicates, the first
				// entry wins.
				return (from userInterfaceDescription in this.userInterfaceContainerList
					where string.Compare(userInterfaceDescription.GetInvokeId(), invokeId, StringComparison.OrdinalIgnoreCase) == 0
					select userInterfaceDescription).FirstOrDefault<DtmUserInterfaceContainerDescription>();
			}
		}

		/// <summary>
		/// Looks up the user interface container description which has the specified function id.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <returns>The matching user interface container description or null.</returns>
		private DtmUserInterfaceContainerDescription LookupDtmUserInterfaceContainerDescriptionByFunctionId(string functionId)
		{
			lock (this.userInterfaceContainerListLock)
			{
				// Function ids are compared exactly and case-sensitively, unlike invoke ids.
				return (from userInterfaceDescription in this.userInterfaceContainerList
					where userInterfaceDescription.FunctionId == functionId
					select userInterfaceDescription).FirstOrDefault<DtmUserInterfaceContainerDescription>();
			}
		}

		/// <summary>
		/// Looks up the user interface container description which holds the specified user interface container.
		/// </summary>
		/// <param name="userInterfaceContainer">The DTM ui container info object.</param>
		/// <returns>The matching user interface container description or null.</returns>
		private DtmUserInterfaceContainerDescription LookupDtmUserInterfaceContainerDescription(MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase userInterfaceContainer)
		{
			lock (this.userInterfaceContainerListLock)
			{
				// Matches by object reference, so only the registered container instance itself is
				// found.
				return (from userInterfaceDescription in this.userInterfaceContainerList
					where userInterfaceContainer == userInterfaceDescription.UserInterfaceContainer
					select userInterfaceDescription).FirstOrDefault<DtmUserInterfaceContainerDescription>();
			}
		}

		/// <summary>
		/// Gets a list of user interface containers.
		/// </summary>
		private ReadOnlyCollection<MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase> GetUserInterfaceContainers()
		{
			lock (this.userInterfaceContainerListLock)
			{
				// The copy is taken under the lock and returned read-only; later list changes do
				// not show up in it.
				return (from userInterfaceDescription in this.userInterfaceContainerList
					select userInterfaceDescription.UserInterfaceContainer).ToList<MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase>().AsReadOnly();
			}
		}

		private void AddUserInterfaceContainerToList(string functionId, MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase userInterfaceContainer)
		{
			// Null is rejected. The same function id may be registered several times; only
			// non-modal opens check for an existing entry.
			if (userInterfaceContainer == null)
			{
				throw new ArgumentNullException("userInterfaceContainer");
			}

			DtmUserInterfaceContainerDescription userInterfaceContainerDescription = new DtmUserInterfaceContainerDescription(functionId, userInterfaceContainer);
			// Raises OnDtmUiOpening with the description's invoke id before the entry is added.
			// Removal later raises OnDtmUiClosed with the same id.
			base.OnDtmUiOpening(userInterfaceContainerDescription.GetInvokeId());
			lock (this.userInterfaceContainerListLock)
			{
				userInterfaceContainerDescription.IsUiOpen = true;
				this.userInterfaceContainerList.Add(userInterfaceContainerDescription);
			}
		}

		private void RemoveDtmUserInterfaceContainerDescription(DtmUserInterfaceContainerDescription userInterfaceContainerDescription)
		{
			if (userInterfaceContainerDescription == null)
			{
				throw new ArgumentNullException("userInterfaceContainerDescription");
			}
			// Removal and the closed notification both happen while the lock is held.
			// OnDtmUiClosed fires only for entries still marked open.
			lock (this.userInterfaceContainerListLock)
			{
				this.userInterfaceContainerList.Remove(userInterfaceContainerDescription);
				if (userInterfaceContainerDescription.IsUiOpen)
				{
					base.OnDtmUiClosed(userInterfaceContainerDescription.GetInvokeId(), false);
				}
			}
		}

		/// <summary>
		/// Describes an open user interface container of the DTM.
		/// </summary>
		private sealed class DtmUserInterfaceContainerDescription
		{
			/// <summary>
			/// Fixed at construction, so the id reported on opening and closing stays the same even
			/// if the container's own id changes.
			/// </summary>
			private string invokeId;

			public DtmUserInterfaceContainerDescription(string functionId, MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase userInterfaceContainer)
			{
				this.UserInterfaceContainer = userInterfaceContainer;
				this.FunctionId = functionId;
				this.invokeId = this.UserInterfaceContainer.InvokeId;
				// A container without an invoke id gets a new GUID, so every entry has a non-empty
				// id for its open and close notifications.
				if (string.IsNullOrEmpty(this.invokeId))
				{
					this.invokeId = Guid.NewGuid().ToString();
				}
			}

			public MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.DtmGuiContainerBase UserInterfaceContainer { get; private set; }

			public string FunctionId { get; private set; }

			/// <summary>
			/// Set to true when the entry is added. OpenDtmUserInterface clears it when no window
			/// was opened, which suppresses the closed notification on removal.
			/// </summary>
			public bool IsUiOpen { get; set; }

			public string GetInvokeId()
			{
				return this.invokeId;
			}
		}
	}
}
