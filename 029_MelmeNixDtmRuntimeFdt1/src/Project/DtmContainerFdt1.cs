using Fdt;
using Fdt.Frame.AnyGuiInfo;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Interop.NativeUtilities;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Communication;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.AnyGui;
using MelmeNix.DtmRuntime.Fdt1.Communication;
using MelmeNix.DtmRuntime.Fdt1.Data;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.DtmRuntime.Fdt1.Transformers;
using MelmeNix.DtmRuntime.Interfaces.Fdt1;
using MelmeNix.DtmRuntime.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using EnvironmentBrokenException = MelmeNix.Runtime.Exceptions.COMEnvironmentBrokenException;
using MelmeNix.Runtime.Fdt1;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt3;
using MelmeNix.Runtime.Xml;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Xml;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
	//The main container class.
	internal partial class DtmContainerFdt1 : DtmSingleDataAccess, IBaseAspects, ILoggingAspectProvider, IDtmContainer, IDtmContainerFdt1, IDtmActiveProtocolsService, IDtmLifeTime, IDtmProgressOperationWatcher
	{
		private readonly int _dtmOnlineOperationDelay;
		private readonly bool _waitUntilDisposeFinalized;

		private readonly IDtmRuntimeTopology _runtimeTopology;

		private bool _isFinalizing;

		private readonly WithTimestamp<List<CommChannelInfo>> _commChannelInfosBackingField = new WithTimestamp<List<CommChannelInfo>>(null);

		#region Constructors and destructors

		public DtmContainerFdt1(IBaseAspects parent, DTMThreadingModelEnum dtmThreadingModel, DataAccessModeEnum dataAccessMode, CultureInfo culture = null)
			: base(parent)
		{
			DtmContainerState = DtmContainerState.Running;

			DtmThreadingModel = dtmThreadingModel;
			DataAccessMode = dataAccessMode;
			Culture = culture ?? Thread.CurrentThread.CurrentUICulture;

			_runtimeTopology = DtmContainerManagerFdt1.FrameProject.RuntimeTopology;

			_dtmOnlineOperationDelay = Settings.GetSetting(LegacySetting.DtmOnlineOperationDelay, 0);
			_waitUntilDisposeFinalized = Settings.GetSetting(LegacySetting.WaitUntilDisposeFinalized, false);

			//Create a copy of the containers IoC container, to add the newly created DTM container interface to it.
			IocContainer = IocContainer.CreateCopy();
			IocContainer.RegisterInstance<IBaseAspects>(this, false);
			IocContainer.RegisterInstance<IDtmContainer>(this, false);
		}

		#endregion

		#region Properties

		public bool IsRunning => ExternalDtmState != DTMStateEnum.external_dtm_stateApplicationClosed;

		public string DtmProgId
		{
			get
			{
				if (DtmData.DeviceTypeInfo is ITypeInfoProviderFdt1)
					return ((ITypeInfoProviderFdt1)DtmData.DeviceTypeInfo).DtmProgId;
				else
					return string.Empty;
			}
		}

		/// <inheritdoc />
		public string DtmFunctionsXml => GetDtmFunctions(true);

		/// <inheritdoc />
		public string DtmParameterXml
		{
			get
			{
				XmlNamespaceManager _; // dummy
				return GetDtmParametersXml(out _).InnerXml;
			}
			set
			{
				SetDtmParametersXml(value);
			}
		}

		/// <inheritdoc />
		public string DtmInformationXml
		{
			get
			{
				XmlNamespaceManager _; // dummy
				return GetDtmInformation(out _);
			}
		}

		public bool SupportsOnlineFunctions => Fdt12XDtmObject is IDtmOnlineParameter;

		#region Not shared between Fdt A and B for now

		/// <summary>
		/// Gets the DTM process id
		/// </summary>
		public int DtmProcessId => base.DtmProcessId;

		#endregion

		/// <inheritdoc />
		public bool IsBusy => IsBusyCore;

		public int DtmOnlineOperationDelay => _dtmOnlineOperationDelay;

		#region Not shared between Fdt A and B for now

		public bool HasActiveParent
		{
			get
			{
				var node = FindRuntimeTopologyNode();
				return node != null && node.ParentNodes.Any(n => DtmContainerManagerFdt1.IsDtmActive(n.SystemTag));
			}
		}

		public bool HasActiveChild
		{
			get
			{
				var node = FindRuntimeTopologyNode();
				return node != null && node.ChildNodes.Any(LocHasActiveChildPredicate);
			}
		}

		#endregion

		/// <summary>
		/// Cached per parameter XML timestamp: recomputed when empty, null, or older than the
		/// current parameter XML. An empty list is never treated as a valid cache, so a DTM without
		/// channels recomputes on every read.
		/// </summary>
		public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
		{
			get
			{
				var commChannelInfoTimestamp = DtmParameterXmlTimestamp;

				if (_commChannelInfosBackingField.Value == null || _commChannelInfosBackingField.Value.Count == 0 ||
				    _commChannelInfosBackingField.Timestamp < commChannelInfoTimestamp)
				{
					_commChannelInfosBackingField.SetValueAndTimestamp(GetCommChannelInfos(), commChannelInfoTimestamp);
				}

				return _commChannelInfosBackingField.Value;
			}
		}

		/// <summary>The communication channels that the DTM's parameter document lists.</summary>
		private List<CommChannelInfo> GetCommChannelInfos()
		{
			XmlNamespaceManager nsMgr;
			return XmlFunctions.GetCommChannelInfosFromParameterXml(GetDtmParametersXml(out nsMgr).OuterXml).ToList();
		}

		/// <inheritdoc />
		protected override bool CanBeDisposed
		{
			get
			{
				if (DtmContainerState == DtmContainerState.DisposeCurrentlyActive) return false;

				var maxFinalState = _waitUntilDisposeFinalized ? DTMStateMachineEnum.external_dtm_stateUndefined : DTMStateMachineEnum.external_dtm_stateOffline;

				if (DtmState > maxFinalState) return false;

				return !IsBusyCore;
			}
		}

		private ITopologyNode FindRuntimeTopologyNode()
		{
			return _runtimeTopology.FindNodeWithPreliminary(DtmId);
		}

		#endregion

		#region Methodes & Functions

		/// <inheritdoc />
		public void StartNewDtm(IDtmData dtmData)
		{
			DtmData = dtmData;
			DtmDataFdt1 = (dtmData as IDtmDataFdt1) ?? throw new ArgumentException(StringResources.IDtmDataNoDtmDataFdt1Url, StringResources.IDtmDataNoDtmDataFdt1);

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer003);
			try
			{
				//allow operation
				DtmContainerState = DtmContainerState.Running;

				//must to be set also here because a device type with a gateway can have persistence data although it has no point group
				var persistentData = dtmData.PersistentData != null && dtmData.PersistentData.InstanceData != null && dtmData.PersistentData.InstanceData.Any();

				StartDtm(persistentData);
			}
			catch (EnvironmentBrokenException)
			{
				// Throw the original exception
				throw;
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer004 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer025);
		}

		/// <summary>
		/// Starts the new DTM without DTMStart protocol call
		/// </summary>
		/// <param name="dtmData">The DTM data.</param>
		/// <param name="finalDtmState">State of the final DTM.</param>
		/// <param name="fdtVersionToCallEnvironmentFor">The FDT version to call environment for.</param>
		public void StartNewDtm(IDtmData dtmData, DTMStateMachineEnum finalDtmState, FDTVersion fdtVersionToCallEnvironmentFor)
		{
			DtmData = dtmData;
			DtmDataFdt1 = (dtmData as IDtmDataFdt1) ?? throw new ArgumentException(StringResources.IDtmDataNoDtmDataFdt1Url, StringResources.IDtmDataNoDtmDataFdt1);

			// We save the values which are needed when we call the persistence storage events from Fdt1
			FinalDtmState = finalDtmState;
			FdtVersionToCallEnvironmentFor = fdtVersionToCallEnvironmentFor;

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer003);
			try
			{
				//allow operation
				DtmContainerState = DtmContainerState.Running;

				StartDtm(false);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer004 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
			finally
			{
				// We need to set it back because otherwise the LoadVersionConvert method is not working as expected since we call it
				// for all loadings and not only for the conversion calls.
				FinalDtmState = DTMStateMachineEnum.external_dtm_stateUndefined;
				FdtVersionToCallEnvironmentFor = null;
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer025);
		}

		/// <inheritdoc />
		public void LoadDtm(IDtmData dtmData)
		{
			DtmData = dtmData;
			DtmDataFdt1 = (dtmData as IDtmDataFdt1) ?? throw new ArgumentException(StringResources.IDtmDataNoDtmDataFdt1Url, StringResources.IDtmDataNoDtmDataFdt1);

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer005);

			//allow operation
			DtmContainerState = DtmContainerState.Running;

			try
			{
				StartDtm(true);
			}
			catch (EnvironmentBrokenException)
			{
				// Throw the original exception
				throw;
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer011 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer026);
		}

		/// <summary>
		/// Loads the new DTM without DTMLoad protocol call
		/// </summary>
		/// <param name="dtmData">The DTM data.</param>
		/// <param name="finalDtmState">State of the final DTM.</param>
		/// <param name="fdtVersionToCallEnvironmentFor">The FDT version to call environment for.</param>
		public void LoadDtm(IDtmData dtmData, DTMStateMachineEnum finalDtmState, FDTVersion fdtVersionToCallEnvironmentFor)
		{
			DtmData = dtmData;
			DtmDataFdt1 = (dtmData as IDtmDataFdt1) ?? throw new ArgumentException(StringResources.IDtmDataNoDtmDataFdt1Url, StringResources.IDtmDataNoDtmDataFdt1);

			// We save the values which are needed when we call the persistence storage events from Fdt1
			FinalDtmState = finalDtmState;
			FdtVersionToCallEnvironmentFor = fdtVersionToCallEnvironmentFor;

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer005);

			try
			{
				//allow operation
				DtmContainerState = DtmContainerState.Running;

				StartDtm(true);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer011 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
			finally
			{
				// We need to set it back because otherwise the LoadVersionConvert method is not working as expected since we call it
				// for all loadings and not only for the conversion calls.
				FinalDtmState = DTMStateMachineEnum.external_dtm_stateUndefined;
				FdtVersionToCallEnvironmentFor = null;
			}
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer026);
		}
		/// <inheritdoc />
		public void SaveDtm()
		{
			if (DataAccessMode == DataAccessModeEnum.SingleDataAccess)
				throw new InvalidDataAccessModeException(this, DtmContainerResources.DTMContainer018);

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer006);

			InvokePersistSave();

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer027);
		}

		/// <inheritdoc />
		public bool ImportDtm(IDtmData dtmData, DTMImportExportData importExportData, ImportBehavior importBehavior)
		{
			DtmData = dtmData;
			DtmDataFdt1 = (dtmData as IDtmDataFdt1) ?? throw new ArgumentException(StringResources.IDtmDataExceptionUrl, StringResources.IDtmDataThe);

			DtmContainerState = DtmContainerState.Running;

			var dtmWasStarted = false;

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer028);

			if (importExportData.DTMPersistentData == null)
			{
				if (!importBehavior.NotStartDtm)
				{
					try
					{
						StartDtm(false);
						dtmWasStarted = true;
					}
					catch (DTMNotInstalledException)
					{
						if (!importBehavior.SucceedEvenDtmNotInstalled)
							throw;
					}
					catch (Exception ex)
					{
						var exceptionmessage = DtmContainerResources.DTMContainer030 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
						throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
					}
				}

				LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer029);
				return dtmWasStarted;
			}

			if (importExportData.DTMExportFormat != DTMImportExportData.DTMExportFormatEnum.dtmImportExport)
			{
				try
				{
					InvokeImport(importExportData, importBehavior);

					if (!importBehavior.NotStartDtm)
					{
						StartDtm(true);
						dtmWasStarted = true;
					}
				}
				catch (DTMNotInstalledException)
				{
					if (!importBehavior.SucceedEvenDtmNotInstalled)
						throw;
				}
				catch (Exception ex)
				{
					var exceptionmessage = DtmContainerResources.DTMContainer030 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
					throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
				}
			}
			else
			{
				try
				{
					if (!importBehavior.NotStartDtm)
					{
						StartDtm(false);
						dtmWasStarted = true;
					}

					InvokeImport(importExportData, importBehavior);
				}
				catch (DTMNotInstalledException)
				{
					if (!importBehavior.SucceedEvenDtmNotInstalled)
						throw;
				}
				catch (Exception ex)
				{
					var exceptionmessage = DtmContainerResources.DTMContainer030 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
					throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
				}
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer029);
			return dtmWasStarted;
		}

		/// <inheritdoc />
		public DTMImportExportData ExportDtm(ExportType exportType, ExportBehavior exportBehavior)
		{
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer031);
			DTMImportExportData importExportData;
			try
			{
				importExportData = InvokeExport(exportType, exportBehavior);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer033 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}

			// Add version information node
			try
			{
				// Get hold of all version information:
				var version = GetDtmInformation(out var dummynamespaceManager);

				var xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(version);
				dummynamespaceManager.AddNamespace(Namespaces.FdtApplicationNsPrefix, Namespaces.FdtTnsUrl);
				dummynamespaceManager.AddNamespace(Namespaces.FdtConfigurationNsPrefix, Namespaces.FdtConfigurationUrl);
				var versionNode = xmlDoc.SelectSingleNode(Fdt1Constants.FetchInformationFromDevice, dummynamespaceManager);

				// Store in DTM meta information
				importExportData.DtmInfoVersionInformationNode = versionNode;
			}
			catch (RuntimeFrameException ex)
			{
				LogEvent(LogEventTypeEnum.eException, ex.Message, ex);
			}

			// Bus address choice: none when the list is null; the only one when there is one;
			// otherwise the active one, falling back to the first when none is flagged active.
			var busAddresses = DtmDataFdt1.BusAddressFdt1;
			if (busAddresses == null)
			{
				importExportData.BusAddress = null;
			}
			else if (busAddresses.Length == 1)
			{
				importExportData.BusAddress = busAddresses[0];
			}
			else
			{
				foreach (var ba in busAddresses)
				{
					if (ba.IsActiveBusAddress)
					{
						importExportData.BusAddress = ba;
						break;
					}
				}
			}

			if (importExportData.BusAddress == null)
			{
				importExportData.BusAddress = busAddresses != null && busAddresses.Length > 0 ? busAddresses[0] : null;
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer032);
			return importExportData;
		}


		/// <inheritdoc />
		public bool IsDirty()
		{
			return InvokeIsDirty(true);
		}

		/// <inheritdoc />
		public void DisposeRequest(bool asyncly)
		{
			DisposeRequest(asyncly, true);
		}

		#region IDtmActiveProtocolsService Members

		/// <summary>
		/// Using the first ActiveProtocolsReceivedFromDTM event to initialize the ActiveProtocols property.
		/// </summary>
		/// <returns>True if the initialization had an effect, false if not.</returns>
		public bool InitializeActiveProtocols()
		{
			// We don't have any protocol functions in FDT1
			return false;
		}

		/// <summary>
		/// Intentionally empty; this protocol version has no protocol functions.
		/// </summary>
		public void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> protocolIds)
		{
			// We don't have any protocol functions in FDT1
		}
		#endregion

		public bool WaitForStarted(bool forceLoad = false)
		{
			WaitWhileStarting(forceLoad);
			return true;
		}

		public bool WaitForReleased()
		{
			WaitWhileDisposing();
			return true;
		}

		public void InitializeBusAddressAfterLoad()
		{
		}

		public void SetActiveBusAddressInstance(string parentDtmId, string parentChannelId)
		{
			var busAddresses = GetBusAddress(true, false);
			if (busAddresses == null || busAddresses.Length == 0)
				return;

			if (busAddresses.Length == 1)
			{
				busAddresses[0].IsActiveBusAddress = true;
				DtmData.CurrentBusAddressString = busAddresses[0].BusAddressString;
				return;
			}

			var parameterXml = DtmParameterXml;
			var protocolId = IocContainer.Resolve<IDtmRuntimeTopology>(true)
				.GetMatchingProtocolsWithParentChannel(DtmDeviceTypeInfo, parentDtmId, parentChannelId).First().ProtocolId;
			var matchingBusAddress = XmlFunctions.GetMatchingBusAddress(parameterXml, protocolId);
			if (matchingBusAddress.Equals(""))
				return;

			DtmData.CurrentBusAddressString = matchingBusAddress;
			foreach (var busAddress in busAddresses)
			{
				busAddress.IsActiveBusAddress = busAddress.BusAddressString.Equals(matchingBusAddress);
			}
		}

		/// <summary>
		/// An active DTM is never released; false tells the caller nothing was done.
		/// </summary>
		public bool Release()
		{
			if (IsActive)
				return false;

			// Releases synchronously, skipping DisposeRequest's offline, UI and reference checks.
			DisposeDtmRequest(false);
			return true;
		}

		/// <summary>
		/// Requests the disposal of the DTM.
		/// </summary>
		/// <param name="asyncCall">true=> FinalDispose() is called asynchron, false => FinalDispose() is called synchron</param>
		/// <param name="throwExceptionIfDtmIsStillInUse">If true, the method will throw an exception if there are still client references.</param>
		public void DisposeRequest(bool asyncCall, bool throwExceptionIfDtmIsStillInUse)
		{
			if (DtmContainerState != DtmContainerState.Running) return;

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer001);

			if (DtmState >= DTMStateMachineEnum.external_dtm_stateAvailable)
			{
				// Goes offline through the manager, keyed by system tag, rather than directly on
				// this instance.
				DtmContainerManagerFdt1.SetDtmOffline(SystemTag, asyncCall);
			}

			CloseAllOpenedUserInterfaces(asyncCall, throwExceptionIfDtmIsStillInUse);

			if (ClientReferences.HasReference)
			{
				if (!asyncCall)
				{
					var exceptionmessage = string.Format(CultureInfo.InvariantCulture, StringResources.IDtmDataIndentNewLine, DtmContainerResources.DTMContainer059);
					throw new RuntimeFrameException(this, exceptionmessage,
						new DTMStillInUseException(this, DtmId, exceptionmessage));
				}

				LogEvent(LogEventTypeEnum.eInformation, DtmContainerResources.DTMContainer060);
			}

			if (IsBusyCore)
			{
				if (!asyncCall)
				{
					throw new RuntimeFrameException(this,
						string.Format(CultureInfo.InvariantCulture, StringResources.IDtmDataIndentNewLine, DtmContainerResources.DTMContainer061));
				}

				LogEvent(LogEventTypeEnum.eInformation, DtmContainerResources.DTMContainer062);
			}

			DisposeDtmRequest(asyncCall);

			// The IoC copy created in the constructor is disposed here, after the dispose request,
			// so services resolved during teardown still work.
			IocContainer.Dispose();
		}

		/// <inheritdoc />
		public void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] data)
		{
			var logEvent = new LogEvent
			{
				Type = eventType,
				Source = InternalModuleInfo.ModuleName,
				DtmId = DtmId,
				DtmSystemGuiLabel = DtmData.XmlParameterTag,
				Message = message,
				Data = data
			};
			LogEvent(logEvent);
		}

		/// <summary>
		/// Removes the and dispose DTM.
		/// </summary>
		/// <param name="skipRefCountCheck">if set to <c>true</c> [skip ref count check].</param>
		/// <exception cref="RuntimeFrameException"></exception>
		public void RemoveAndDisposeDtm(bool skipRefCountCheck)
		{
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer009);

			if (!skipRefCountCheck)
			{
				if (ClientReferences.HasReference)
				{
					var exceptionmessage = string.Format(CultureInfo.InvariantCulture, StringResources.IDtmDataIndentNewLine, DtmContainerResources.DTMContainer059);
					throw new DTMStillInUseException(this, DtmId, exceptionmessage);
				}

				if (IsBusyCore)
				{
					var exceptionmessage = string.Format(CultureInfo.InvariantCulture, StringResources.IDtmDataIndentNewLine, DtmContainerResources.DTMContainer061);
					throw new DTMException(this, DtmId, exceptionmessage);
				}
			}

			try
			{
				// No more user interaction
				CloseAllOpenedUserInterfaces(skipRefCountCheck, true);

				DeleteAndDisposeDtmRequest(skipRefCountCheck);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer010 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer033);
		}

		/// <summary>Marker in a function id after which the documentation row to open follows ("id" + marker + ":" + row).</summary>
		private const string DtmDocumentationRow = "DtmDocumentationRow";

		/// <inheritdoc />
		public void ExecuteFunction(string function, bool forceOpenUi)
		{
			var functionDocIndex = function.IndexOf(DtmDocumentationRow, StringComparison.OrdinalIgnoreCase);
			var extractFunctionDocRow = functionDocIndex > -1;

			var documentationRow = string.Empty;
			if (extractFunctionDocRow)
			{
				// Force loading of Functions XML in cache to have row functionality when FF002 is specified
				GetDtmFunctions(false);

				var functionName = function.Substring(0, functionDocIndex);
				// The +1 skips the single separator after the marker. Example: "12" + marker + ":"
				// + "3" gives name "12" and row "3".
				documentationRow = function.Substring(functionDocIndex + DtmDocumentationRow.Length + 1);

				function = functionName;
			}

			var logmessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer020, function);
			LogEvent(LogEventTypeEnum.eVerbose, logmessage);

			try
			{
				var uiOpened = false;
				var uiOpenRequest = false;
				var uiOpenRequestForced = false;
				var docOpenRequest = false;

				var functionElement = ExtractFunctionFromFunctionsXml(function);
				if (functionElement == null)
				{
					var exceptionmessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer022, function);
					throw new RuntimeFrameException(this, exceptionmessage);
				}

				switch (functionElement.Name)
				{
					case Fdt1Constants.Function:
						uiOpenRequest = true;
						break;
					case Fdt1Constants.StandardFunction:
						uiOpenRequestForced = true;
						break;
					case Fdt1Constants.HelpDocument:
						docOpenRequest = true;
						break;
				}

				var forceUiAttribute = functionElement.GetAttributeNode(Fdt1Constants.ForceToOpenUiAttribute);
				// ForceToOpenUi on the element only takes effect when the caller also passes
				// forceOpenUi. A plain Function then opens its UI instead of being invoked; a
				// StandardFunction always opens its UI.
				if ((forceUiAttribute != null) && XmlConvert.ToBoolean(forceUiAttribute.Value))
				{
					// The forceOpenUi argument is only taken over if Ui should be openeable. In case we request the function differently,
					// e. g. by the DTMFunction element that is contained in the HelpDocument, we use the functions XML settings.
					uiOpened = forceOpenUi;
				}

				if (uiOpenRequest && uiOpened || uiOpenRequestForced)
					OpenDtmUserInterface(function, functionElement, forceOpenUi, extractFunctionDocRow, documentationRow);
				else if (uiOpenRequest)
					InvokeDtmFunction(function, functionElement);
				else if (docOpenRequest)
					OpenDtmDocument(function, functionElement);
			}
			catch (EnvironmentBrokenException)
			{
				// Throw the original exception
				throw;
			}
			catch (Exception ex)
			{
				var exceptionmessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer019, function);
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}

			logmessage = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer021, function);
			LogEvent(LogEventTypeEnum.eVerbose, logmessage);
		}

		/// <inheritdoc />
		public string GetDocumentation(string key)
		{
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer035);

			string documentationXml;
			try
			{
				OnDtmProgressOperationStarted();
				documentationXml = GetDocumentationXml(key);
			}
			finally
			{
				OnDtmProgressOperationStopped();
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer036);
			return documentationXml;
		}

		/// <summary>
		/// Closes all opened USER INTERFACES.
		/// </summary>
		/// <param name="forceClose">if set to <c>true</c> [force close].</param>
		/// <exception cref="RuntimeFrameException"></exception>
		public void CloseAllOpenedUserInterfaces(bool forceClose)
		{
			try
			{
				CloseAllOpenedUserInterfaces(forceClose, true);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer040 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
		}

		/// <summary>
		/// Sets the DTM device online.
		/// </summary>
		/// <param name="commChHolder">The CommCh holder.</param>
		/// <exception cref="RuntimeFrameException"></exception>
		public void SetDtmOnline(ICommChannelContainer commChHolder)
		{
			if (DtmState >= DTMStateMachineEnum.external_dtm_stateAvailable)
			{
				commChHolder?.Dispose();
				return;
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer041);

			try
			{
				DtmOnlineRequest(commChHolder);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer043 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer042);
		}

		/// <summary>
		/// Sets the DTM device off line.
		/// </summary>
		/// <param name="asynchron">if set to <c>true</c> [asynchron].</param>
		/// <exception cref="RuntimeFrameException"></exception>
		public void SetDtmOffline(bool asynchron)
		{
			if (DtmState <= DTMStateMachineEnum.external_dtm_stateOffline)
			{
				return;
			}

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer044);
			try
			{
				DtmOfflineRequest(asynchron);
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer046 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer045);
		}

		/// <summary>
		/// Uploads the parameters from the device.
		/// </summary>
		/// <exception cref="InvalidOperationException"></exception>
		/// <exception cref="InvalidDTMStateException"></exception>
		/// <exception cref="RuntimeFrameException"></exception>
		public void UploadParameters()
		{
			if (!SupportsOnlineFunctions)
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions013);

			if (IsUploadOrDownloadActive)
				throw new InvalidOperationException(DtmContainerResources.DTMContainer024);

			if (IsBusy)
				throw new InvalidOperationException(DtmContainerResources.DTMContainer064);

			//It does not make sense to allow backup/restore functionality if we are not "Available"
			if (DtmState < DTMStateMachineEnum.external_dtm_stateAvailable)
				throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, Resources.RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer047);
			try
			{
				UploadParameterRequest();
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer049 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer048);
		}

		/// <summary>
		/// Downloads the parameters from device.
		/// </summary>
		/// <exception cref="InvalidOperationException"></exception>
		/// <exception cref="InvalidDTMStateException"></exception>
		/// <exception cref="RuntimeFrameException"></exception>
		public void DownloadParameters()
		{
			if (!SupportsOnlineFunctions)
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions013);

			if (IsUploadOrDownloadActive)
				throw new InvalidOperationException(DtmContainerResources.DTMContainer024);

			if (IsBusy)
				throw new InvalidOperationException(DtmContainerResources.DTMContainer064);

			//It does not make sense to allow backup/restore functionality if we are not "Available"
			if (DtmState < DTMStateMachineEnum.external_dtm_stateAvailable)
				throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, Resources.RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer050);
			try
			{
				DownloadParameterRequest();
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer052 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer051);
		}

		/// <summary>
		/// Cancels the backup or restore operation, if not possible false will be returned.
		/// </summary>
		/// <returns>True if op could be cancelled, false if not.</returns>
		/// <exception cref="InvalidOperationException"></exception>
		/// <exception cref="DTMFunctionNotSupportedException"></exception>
		/// <exception cref="RuntimeFrameException"></exception>
		public bool CancelOperation()
		{
			if (!IsUploadOrDownloadActive)
				throw new InvalidOperationException(DtmContainerResources.DTMContainer023);

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer053);
			try
			{
				return CancelOperationRequest();
			}
			catch (DTMFunctionNotSupportedException)
			{
				// Throw the original exception
				throw;
			}
			catch (Exception ex)
			{
				var exceptionmessage = DtmContainerResources.DTMContainer055 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
			finally
			{
				LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer054);
			}
		}

		/// <summary>
		/// When using this method, it is guaranteed that a DTM after "internalStarting" is created
		/// and "externalStarting" is about to be called.
		/// It is used to guarantee synchronous object creation in async FDT1 documentation support
		/// </summary>
		/// <param name="forceLoad">set to true for load, otherwise new creation is expected</param>
		public void WaitWhileStarting(bool forceLoad = false)
		{
			var dtmStarting = DtmState;
			var waitUntil = forceLoad ? DTMStateMachineEnum.external_dtm_stateSuspended : DTMStateMachineEnum.external_dtm_stateOffline;

			if (dtmStarting >= waitUntil)
				return;

			var waitHandler = new DynamicWaitEvent(true, false);
			var delay = 50;
			while (dtmStarting < waitUntil)
			{
				waitHandler.Wait(delay);
				dtmStarting = DtmState;

				// The holder is disposed each iteration so the manager reference is not kept
				// across the wait.
				using (var holder = DtmContainerManagerFdt1.TryGetDtmContainer(SystemTag))
				{
					if (holder == null || !ReferenceEquals(holder.DtmContainer, this))
						break;
				}
			}
		}

		/// <summary>
		/// Blocks while a dispose is in progress, polling every 50 ms until the state leaves
		/// DisposeCurrentlyActive or the prepare-to-release budget runs out. Example: a budget of
		/// 500 allows 10 polls before finalizing here.
		/// </summary>
		public void WaitWhileDisposing()
		{
			var dtmContainerState = DtmContainerState;
			var waitHandler = new DynamicWaitEvent(true, false);
			var delay = 50;
			ResetPrepareToReleaseWaitTime();
			// For non responding frame application or proper shutdown, wait configured time or less
			while (dtmContainerState == DtmContainerState.DisposeCurrentlyActive && _prepareToReleaseWaitTime > 0)
			{
				waitHandler.Wait(delay);
				// The budget counts down by the nominal delay, not by measured elapsed time, so
				// the real wait can be longer when Wait returns late.
				_prepareToReleaseWaitTime -= delay;
				dtmContainerState = DtmContainerState;
			}

			// Try to finalize from here, in case application / frame hangs / does not respond.
			if (dtmContainerState == DtmContainerState.DisposeCurrentlyActive)
			{
				// Forces finalization when the frame never completed the dispose itself;
				// FinalDispose's reentrance guard makes this harmless if it finished meanwhile.
				FinalDispose();
			}
		}

		#endregion

		#region Methods

		/// <inheritdoc />
		public bool GetFunctionStatusChecked(int functionId)
		{
			var functionElement = ExtractFunctionFromFunctionsXml(functionId.ToString(CultureInfo.InvariantCulture));
			if (functionElement == null)
				return false;

			switch (functionElement.Name)
			{
				case Fdt1Constants.Function:
					var dtmFunctionXml = new DTMFunctionXml(DtmFunctionsXml);
					foreach (var function in dtmFunctionXml.Functions)
					{
						if (function.FunctionId == functionId.ToString(CultureInfo.InvariantCulture))
							return function.Status.IsChecked;
					}
					break;

				case Fdt1Constants.StandardFunction:
					var standardFunctionsXml = new DTMFunctionXml(DtmFunctionsXml);
					foreach (var standardFunction in standardFunctionsXml.StandardFunctions)
					{
						if (standardFunction.FunctionId == functionId.ToString(CultureInfo.InvariantCulture))
							return standardFunction.Status.IsChecked;
					}
					break;
			}

			foreach (XmlNode node in functionElement.GetElementsByTagName(Fdt1Constants.StatusAnyNode))
			{
				if (node.Attributes != null)
					return Convert.ToBoolean(node.Attributes[Fdt1Constants.IsChecked].Value);
			}

			return false;
		}

		public void OnChildDtmEvent(ChildDtmEventArguments arguments)
		{
			var dtmId = GuidConverter.GuidToString(arguments.ChildDtmSystemTag);
			OnDtmChildParameterChanged(dtmId, true);
		}
		#endregion

		#region Containers events

		public override void OnFunctionChanged(string dtmId)
		{
			base.OnFunctionChanged(dtmId);

			// The cache is always cleared, but it is only refilled and the change only forwarded
			// once the DTM is at least Suspended. This keeps an early change notification from
			// altering the first functions read.
			ClearCachedFunctions();

			// function changed must not affect cached function xml when functions are read for the first time
			// otherwise subsequent reads may have different results than first read.
			if (DtmState < DTMStateMachineEnum.external_dtm_stateSuspended)
				return;

			GetDtmFunctions(false);
			DtmContainerFunctionChanged(dtmId);
		}

		public override void OnChannelFunctionChanged(string dtmId, string strInfo)
		{
			base.OnChannelFunctionChanged(dtmId, strInfo);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var message = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnChannelFunctionChange, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, message);
			}

			DtmContainerChannelFunctionChanged(dtmId, strInfo);
		}

		public override void OnErrorMessage(string dtmId, string message)
		{
			base.OnErrorMessage(dtmId, message);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnMessage, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}

			DtmContainerOnError(dtmId, message);
		}

		public override void OnProgress(string dtmId, string message, short percent, bool busy)
		{
			base.OnProgress(dtmId, message, percent, busy);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnProgress, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}

			DtmContainerOnProgress(dtmId, message, percent, busy);

			// A final progress report (100 % or more, not busy) is taken as the end of a busy
			// operation.
			if (IsBusy && percent >= 100 && busy == false)
				SetDtmBusyState(false);
		}

		public override void OnPrint(string dtmId, string function)
		{
			base.OnPrint(dtmId, function);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMPrint, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}

			var functionId = ExtractFunctionIdFromFunctionCall(function);
			if (string.IsNullOrEmpty(functionId))
			{
				// If there is no function specified, we always log the print specification to be able to identify the program
				// which calls something that is not associated to a help function.
				LogEvent(LogEventTypeEnum.eWarning, DtmContainerResources.DTMContainer063, function);
			}

			DtmContainerOnPrint(dtmId, functionId);
		}

		public override void OnNavigation(string functionToDisplay)
		{
			base.OnNavigation(functionToDisplay);

			// This compares the function string, not a DTM id, with DtmId, so the warning fires
			// whenever they differ.
			if (!DtmId.Equals(functionToDisplay, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnNavigation, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}

			DtmContainerOnNavigation(functionToDisplay);
		}

		public override void OnAuditTrailEvent(string dtmId, string strInfo)
		{
			base.OnAuditTrailEvent(dtmId, strInfo);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnAuditTrailEvent, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}
			DtmContainerOnAuditTrailEvent(dtmId, strInfo);
			TransformAndFireAuditTrailEventToHost(strInfo);
		}

		public override bool OnEndTransaction(string dtmId)
		{
			var retval = base.OnEndTransaction(dtmId);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnEndTransaction, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}

			DtmContainerOnAuditTrailEnd(dtmId);

			return retval;
		}

		public override bool OnStartTransaction(string dtmId)
		{
			var retval = base.OnStartTransaction(dtmId);

			if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
			{
				var messageDevType = string.Format(Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
					StringResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnStartTransaction, DtmData.DeviceTypeInfo.Name);
				LogEvent(LogEventTypeEnum.eWarning, messageDevType);
			}

			DtmContainerOnAuditTrailStart(dtmId);

			return retval;
		}

		public override void OnApplicationClosed(string dtmId)
		{
			base.OnApplicationClosed(dtmId);

			// Refreshes the cached parameter XML after the DTM's application closes.
			UpdateCachedDtmParametersXml();
		}

		#endregion

		#region Validation

		public override XmlDocument ValidateXmlData(string xmlString, out XmlNamespaceManager nsmgr)
		{
			return Fdt1Validator.ValidateXmlDataDocument(xmlString, out nsmgr);
		}

		/// <summary>
		/// Extracts the function from functions XML.
		/// </summary>
		/// <param name="function">The function.</param>
		/// <returns></returns>
		protected override XmlElement ExtractFunctionFromFunctionsXml(string function)
		{
			var functionsXml = DtmFunctionsXml;
			if (string.IsNullOrEmpty(functionsXml))
				return null;

			var xmlDocument = ValidateXmlData(functionsXml, out var namespaceManager);
			namespaceManager.AddNamespace(Namespaces.FdtApplicationNsPrefix, Namespaces.FdtApplicationUrl);
			namespaceManager.AddNamespace(Namespaces.FdtConfigurationNsPrefix, Namespaces.FdtConfigurationUrl);
			namespaceManager.AddNamespace(Namespaces.FdtOfflineNsPrefix, Namespaces.FdtOfflineUrl);

			// Search for function
			var xpath = Fdt1Constants.ElementFunction_AttrFuncID + function + Fdt1Constants.AttrBodyEnd_Slash;
			var result = (XmlElement)xmlDocument.SelectSingleNode(xpath, namespaceManager);
			if (result != null)
				return result;

			// Search for standard function
			xpath = Fdt1Constants.ElementStandardFunction_AttrFuncID + function + Fdt1Constants.AttrBodyEnd_Slash;
			result = (XmlElement)xmlDocument.SelectSingleNode(xpath, namespaceManager);
			if (result != null)
				return result;

			// Special handling for Download and Upload functions
			var functionId = function;
			var semiColonIndex = function.IndexOf(';');
			if (semiColonIndex >= 0)
			{
				functionId = function.Split(new[] { ';' }, 2)[0];
			}

			// Search for function document
			xpath = Fdt1Constants.ElementHelpDocument;
			var documents = xmlDocument.SelectNodes(xpath, namespaceManager);
			if (documents != null)
			{
				foreach (var item in documents)
				{
					var document = item as XmlElement;
					if (document != null)
					{
						var helpDocumentId = document.GetAttribute(Fdt1Constants.HelpDocumentID).ToLower();
						if (!string.IsNullOrEmpty(helpDocumentId))
						{
							try
							{
								helpDocumentId = new Uri(helpDocumentId).ToString();

								// Help documents have to be resolved because we might use a shortened form e. g. in our navigation
								if (functionId.ToLower() == Fdt3DatatypeHelper.MakeWellFormedUri(helpDocumentId))
									return document;
							}
							catch { }
						}
					}
				}
			}

			return null;
		}

		#endregion

		#region Dispose and finalization

		/// <summary>
		/// The closing log entries are written only when UIs were open before the call.
		/// </summary>
		protected override void CloseAllOpenedUserInterfaces(bool throwExceptionIfDtmIsStillInUse, bool waitUntilClosed)
		{
			var hadOpenUis = HasOpenUserInterfaces;
			if (hadOpenUis)
				LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer038);

			base.CloseAllOpenedUserInterfaces(throwExceptionIfDtmIsStillInUse, waitUntilClosed);

			if (!hadOpenUis)
				return;

			LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer039);
		}

		/// <summary>
		/// Marks DisposeCurrentlyActive before calling the base so CanBeDisposed and repeated
		/// requests see the dispose in progress. On failure the state returns to Running so the
		/// container stays usable and a later dispose can retry. A DTM that was never initialized
		/// is skipped entirely.
		/// </summary>
		protected override void DisposeDtmRequest(bool dontWaitForDispose)
		{
			try
			{
				if (DtmState != DTMStateMachineEnum.external_dtm_stateNotInitialized)
				{
					DtmContainerState = DtmContainerState.DisposeCurrentlyActive;

					base.DisposeDtmRequest(dontWaitForDispose);

					LogEvent(LogEventTypeEnum.eVerbose, DtmContainerResources.DTMContainer002);
				}
			}
			catch (Exception ex)
			{
				// reset DTM state
				DtmContainerState = DtmContainerState.Running;

				var exceptionmessage = DtmContainerResources.DTMContainer008 + System.Environment.NewLine + ex.Message + System.Environment.NewLine;
				throw RuntimeFrameException.GetCausalException(this, exceptionmessage, ex);
			}
		}

		/// <summary>
		/// Same state protocol as DisposeDtmRequest, but the original exception is rethrown
		/// unwrapped.
		/// </summary>
		protected override void DeleteAndDisposeDtmRequest(bool skipDefinitelyInUseCheck)
		{
			try
			{
				if (DtmState != DTMStateMachineEnum.external_dtm_stateNotInitialized)
				{
					DtmContainerState = DtmContainerState.DisposeCurrentlyActive;
					base.DeleteAndDisposeDtmRequest(skipDefinitelyInUseCheck);
				}
			}
			catch (Exception)
			{
				// reset DTM state
				DtmContainerState = DtmContainerState.Running;
				throw;
			}
		}

		/// <summary>
		/// Called when the ActiveProtocols property has changed its value.
		/// </summary>
		/// <param name="protocols">The new value of the <see cref="IDtmActiveProtocolsService.ActiveProtocols"/> property.</param>
		protected override void OnActiveProtocolsChanged(IReadOnlyCollection<BusProtocol> protocols)
		{
			RaiseDtmDataChangedEvent();
		}

		/// <summary>
		/// Idempotent finalizer: acts only while the state is DisposeCurrentlyActive and not
		/// already finalizing, so calls from WaitWhileDisposing, CheckAndFinalizeContainer and the
		/// base dispose path run the manager notification and base.FinalDispose at most once per
		/// dispose cycle.
		/// </summary>
		protected override void FinalDispose()
		{
			// Guard against reentrance
			try
			{
				if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
					return;

				if (_isFinalizing)
					return;

				_isFinalizing = true;

				// The manager is told before the base teardown, so it drops this container even if
				// base.FinalDispose throws.
				DtmContainerManagerFdt1?.OnDtmContainerDisposed(this);

				base.FinalDispose();

				// Set only after base.FinalDispose returns; if it throws, the state stays
				// DisposeCurrentlyActive.
				DtmContainerState = DtmContainerState.Disposed;
			}
			finally
			{
				// Cleared in finally so a throwing base.FinalDispose leaves the state
				// DisposeCurrentlyActive and a later call can retry.
				_isFinalizing = false;
			}
		}
		#endregion

		#region Fdt 1 members

		/// <summary>
		/// Transforms the and audit trail to the host.
		/// </summary>
		/// <param name="eventString">The event string.</param>
		/// <remarks>
		/// Implementation to FDT3
		/// </remarks>
		private void TransformAndFireAuditTrailEventToHost(string eventString)
		{
			// Audit forwarding to the host is skipped without an event logging aspect. Transform
			// failures are logged only and never stop the event.
			if (EventLoggingAspect != null)
			{
				var auditTrailTransformer = new AuditTrailTransformer(this, DtmId);
				FdtList<AuditTrailNotification> auditList = null;
				try
				{
					auditList = auditTrailTransformer.Transform(eventString);
				}
				catch (Exception ex)
				{
					var errormessage = string.Format(StringResources.DTMContainerCannotResolveAuditTrailEvent, ex.Message);
					LogEvent(LogEventTypeEnum.eVerbose, errormessage);
				}

				if (auditList != null)
				{
					var auditTrailEvent = new AuditTrailEvent(GuidConverter.StringToGuid(DtmId), auditList, string.Empty, false);
					EventLoggingAspect.NotifyAuditTrail(auditTrailEvent);
				}
			}
		}

		/// <summary>
		/// Forward the function changed event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		private void DtmContainerFunctionChanged(string dtmId)
		{
			_dtmContainerEvents.OnDtmFunctionChanged(this, dtmId);
		}

		/// <summary>
		/// Forward the function channel changed event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		/// <param name="strInfo">The STR info.</param>
		private void DtmContainerChannelFunctionChanged(string dtmId, string strInfo)
		{
			_dtmContainerEvents.OnDtmChannelFunctionChanged(this, dtmId, strInfo);
		}

		/// <summary>
		/// Forward the error event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		/// <param name="message">The message.</param>
		private void DtmContainerOnError(string dtmId, string message)
		{
			_dtmContainerEvents.OnDtmError(this, dtmId, message);
		}

		/// <summary>
		/// Forward the progress event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		/// <param name="message">The message.</param>
		/// <param name="percent">The percent.</param>
		/// <param name="busy">if set to <c>true</c> [busy].</param>
		private void DtmContainerOnProgress(string dtmId, string message, short percent, bool busy)
		{
			_dtmContainerEvents.OnDtmProgress(this, dtmId, percent, message, busy);
		}

		/// <summary>
		/// Forward the print event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		/// <param name="function">The function.</param>
		private void DtmContainerOnPrint(string dtmId, string function)
		{
			_dtmContainerEvents.OnDtmPrint(this, dtmId, function);
		}

		/// <summary>
		/// Forward the navigation event.
		/// </summary>
		/// <param name="functionToDisplay">The function to display.</param>
		private void DtmContainerOnNavigation(string functionToDisplay)
		{
			_dtmContainerEvents.OnDtmNavigation(this, functionToDisplay);
		}

		/// <summary>
		/// Forward the audit trail start event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		private void DtmContainerOnAuditTrailStart(string dtmId)
		{
			_dtmContainerEvents.OnDtmAuditTrailStart(this, dtmId);
		}

		/// <summary>
		/// Forward the audit trail event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		/// <param name="strInfo">The STR info.</param>
		private void DtmContainerOnAuditTrailEvent(string dtmId, string strInfo)
		{
			_dtmContainerEvents.OnDtmAuditTrail(this, dtmId, strInfo);
		}

		/// <summary>
		/// Forward the audit trail end event.
		/// </summary>
		/// <param name="dtmId">The DTM comm ch.</param>
		private void DtmContainerOnAuditTrailEnd(string dtmId)
		{
			_dtmContainerEvents.OnDtmAuditTrailEnd(this, dtmId);
		}

		/// <summary>
		/// Used when the DTM runs in a surrogate process. If the controller reports the COM object
		/// released, finalize now. If the check fails, kill the surrogate: always for apartment
		/// threading, and otherwise unless the failure was an InvalidComObjectException. In either
		/// failure case the manager is told the container is gone, even though FinalDispose did not
		/// run.
		/// </summary>
		public void CheckAndFinalizeContainer()
		{
			// A DTM with no threading model has no surrogate to check.
			if (DtmThreadingModel == DTMThreadingModelEnum.sharedThread)
			{
				return;
			}

			// Both are captured up front so the catch block uses the same process even if
			// _dtmProcess changes.
			var controller = _dtmProcess?.SurrogateController;
			var surrogateProcess = _dtmProcess?.SurrogateProcess;
			if (controller == null)
			{
				return;
			}

			try
			{
				var isFinalized = controller.CheckDtmReleased(Fdt12XDtmObject);
				if (isFinalized)
				{
					LogEvent(LogEventTypeEnum.eWarning, DtmContainerResources.DTMContainerBase012a);
					FinalDispose();
				}
			}
			catch (Exception ex)
			{
				LogEvent(LogEventTypeEnum.eError, string.Format(StringResources.CheckAndFinalizeContainerException, ex.GetType().Name, ex.Message));
				if (surrogateProcess != null && !surrogateProcess.HasExited)
				{
					// Kill the process if things went wrong
					if (DtmThreadingModel == DTMThreadingModelEnum.dtmProcessPool)
					{
						surrogateProcess.Kill();
					}
					else
					{
						// This is the default behaviour
						if (!(ex is InvalidComObjectException))
						{
							surrogateProcess.Kill();
						}
					}
				}
				DtmContainerManagerFdt1?.OnDtmContainerDisposed(this);
			}
		}

		#endregion

		#region IDtmContainer

		string IDtmContainer.DtmId => DtmId;
		string IDtmContainer.SystemGuiLabel => SystemGuiLabel;
		ITypeInfoProvider IDtmContainer.DtmDeviceTypeInfo => DtmDeviceTypeInfo;
		IDtmData IDtmContainer.DtmData => DtmData;

		Referencer IDtmContainer.ClientReferences => ClientReferences;
		Referencer IDtmContainer.TaskReferences => TaskReferences;
		Referencer IDtmContainer.DtmReferences => DtmReferences;
		IDtmProxyEvents IDtmContainer.Events => Events;

		/// <inheritdoc />
		void IDtmContainer.OnDtmUiOpened(string dtmId)=> base.OnDtmUiOpened(dtmId);

		/// <summary>Starts the DTM and loads its dataset, as <see cref="LoadDtm(IDtmData)"/> does.</summary>
		void IDtmContainer.StartDtm() => StartDtm(true);
		
		#endregion
		#region IDtmLifeTime

		Guid IDtmLifeTime.SystemTag => SystemTag;
		bool IDtmLifeTime.IsActive => IsActive;
		DateTime IDtmLifeTime.LastAccessUtcTime => LastAccessUtcTime;
		event ActiveStateChangedEvent IDtmLifeTime.ActiveStateChanged
		{
			add => ActiveStateChanged += value;
			remove => ActiveStateChanged -= value;
		}

		#endregion

		#region IDtmProgressOperationWatcher

		void IDtmProgressOperationWatcher.OnDtmProgressOperationStarted() => OnDtmProgressOperationStarted();
		void IDtmProgressOperationWatcher.OnDtmProgressOperationStopped() => OnDtmProgressOperationStopped();

		#endregion

		#region IDtmActiveProtocolsService

		IReadOnlyCollection<BusProtocol> IDtmActiveProtocolsService.ActiveProtocols
		{
			get => ActiveProtocols;
			set => ActiveProtocols = value;
		}

		#endregion

		#region Private helpers

		private bool LocHasActiveChildPredicate(ITopologyNode node)
		{
			return DtmContainerManagerFdt1.IsDtmActive(node.SystemTag);
		}
		#endregion
	}
}
