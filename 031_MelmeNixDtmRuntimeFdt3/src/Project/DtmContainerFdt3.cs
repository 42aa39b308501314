namespace MelmeNix.DtmRuntime.Fdt3.Project
{
	using global::Fdt;
	using global::Fdt.Communication;
	using global::Fdt.Dtm;
	using global::Fdt.Dtm.Channels;
	using global::Fdt.Dtm.Functions;
	using global::Fdt.Dtm.IO;
	using global::Fdt.Dtm.Reporting;
	using global::Fdt.Frame;
	using MelmeNix.DtmInterop;
	using MelmeNix.DtmRuntime.Common;
	using MelmeNix.DtmRuntime.Data;
	using MelmeNix.DtmRuntime.Fdt3.Data;
	using MelmeNix.DtmRuntime.Fdt3.Frame;
	using MelmeNix.DtmRuntime.Fdt3.Project.Actions;
	using MelmeNix.DtmRuntime.Fdt3.Project.Ui;
	using MelmeNix.DtmRuntime.Fdt3.Resources;
	using MelmeNix.Runtime;
	using MelmeNix.Runtime.Exceptions;
	using MelmeNix.Runtime.Utilities;
	using MelmeNix.Runtime.Utilities.Fdt3;
	using System;
	using System.Collections.Generic;
	using System.Diagnostics;
	using System.Diagnostics.CodeAnalysis;
	using System.Globalization;
	using System.Linq;
	using System.Threading;
	using System.Windows.Forms;
	using System.Windows.Threading;
	using ExceptionsFdt3 = global::Fdt;
	using IFdt3ChildDtmEvents = global::Fdt.Dtm.IChildDtmEvents;
	using ITopology = MelmeNix.Runtime.ITopology;
	using ScanResultStates = MelmeNix.Runtime.ScanResultStates;
	using WpfApplication = System.Windows.Application;

	/// <summary>
	/// DTM container to handle a 'Fdt3' DTM.
	/// </summary>
	internal class DtmContainerFdt3 : DtmStateMachineFdt3, IDtmContainerFdt3, IDtmProgressOperationWatcher
	{
		#region Fields

		private const string AddressInfoChangedRequestId = "ADDRESS_INFO_CHANGED_REQUEST_ID";
		private const string IdentifierSeparator = "IDENTIFIER_SEPARATOR";

		private readonly int _dtmContainerCreationTimeOut;
		private readonly IChildDtmEventDispatcher _childDtmEventDispatcher;
		private readonly IDtmRuntimeDtmList _dtmRuntimeDtmList;
		private readonly IDtmRuntimeTopology _dtmRuntimeTopology;
		private readonly object _syncObj = new object();
		private readonly ManualResetEvent _createdState = new ManualResetEvent(false);
		private readonly ManualResetEvent _initializedState = new ManualResetEvent(true);
		private readonly ManualResetEvent _configureState = new ManualResetEvent(true);
		private readonly ManualResetEvent _validState = new ManualResetEvent(true);
		private readonly List<IDtmUiContainerFdt3> _uiContainerFdt3List;
		private readonly object _channelInfoSyncObj = new object();

		/// <summary>
		/// Thread synchronization object.
		/// </summary>
		private readonly object _syncState = new object();

		private DynamicWaitEvent _manualDownloadOpFinish = new DynamicWaitEvent(true,true);
		private DynamicWaitEvent _manualUploadOpFinish = new DynamicWaitEvent(true, true);
		private FunctionInfo _functionsBuffer;
		private ReportInfo _reportBuffer;
		private IReadOnlyCollection<CommChannelInfo> _commChannelInfoBuffer;
		private Dictionary<string, ICommunicationChannel> _communicationChannels;
		private DtmState _dtmState;
		private bool _createParameters;
		private bool _cloneParameters;
		private Dictionary<TopologyNode, TopologyNode> _cloneMapping;
		private FrameCallback _frameCallback;
		private bool _isContainerDataTransfer;
		private IAsyncResult _readDataFromDevAsyncResult;
		private bool _cancelReadDataFromDev;
		private IAsyncResult _writeDataToDevAsyncResult;
		private bool _isDtmDataTransfer;
		private bool _cancelWriteDataToDev;
		private bool _showIdentificationArea;
		private IAsyncResult _scanOfBusAdrAsyncResult;

		#endregion

		#region Construction and Destruction

		/// <summary>
		/// Creates an instance of DtmContainerFdt3 for the DTM described by the start arguments.
		/// </summary>
		/// <param name="baseAspects">The base aspects from the parent container.</param>
		/// <param name="lifeTimeCallback">Callback to inform the parent about certain events.</param>
		/// <param name="createDtmArgs">Create arguments.</param>
		public DtmContainerFdt3(IBaseAspects baseAspects, IDtmLifeTimeCallback lifeTimeCallback, StartDtmContainerArgs createDtmArgs) : base(baseAspects, lifeTimeCallback, createDtmArgs.DtmData)
		{
			// The default is 10000 ms. WaitForContainerToGoIdle uses this value as its limit
			// before it throws DTMOfflineRequestException.
			_dtmContainerCreationTimeOut = Settings.GetSetting(DtmFdt3ContainerSettings.DtmContainerCreationTimeOut, 10000);

			var dtmContainerEnvironment = IocContainer.Resolve<IDtmContainerEnvironmentFdt3>(true);
			_showIdentificationArea = true;
			_uiContainerFdt3List = new List<IDtmUiContainerFdt3>();
			// Parameters are created for a new instance, or for a loaded instance that has no
			// instance data. CheckDeviceTypeInfoRefExists returns true in that case.
			_createParameters = !createDtmArgs.IsLoadedFromDatabase || CheckDeviceTypeInfoRefExists(createDtmArgs.DtmData);
			_cloneParameters = createDtmArgs.IsCloned;
			_cloneMapping = createDtmArgs.ChildIdMapping;
			_dtmState = DtmState.Initial;
			_childDtmEventDispatcher = dtmContainerEnvironment.ChildDtmEventDispatcher;
			_dtmRuntimeDtmList = dtmContainerEnvironment.FrameProject.RuntimeDtmList;
			_dtmRuntimeTopology = dtmContainerEnvironment.FrameProject.RuntimeTopology;
			Environment = dtmContainerEnvironment.Environment;
			// The container works on its own copy, so the registrations of this instance as
			// IBaseAspects and IDtmContainer do not leak into the shared container.
			IocContainer = IocContainer.CreateCopy();
			IocContainer.RegisterInstance<IBaseAspects>(this, false);
			IocContainer.RegisterInstance<IDtmContainer>(this, false);
		}

		#endregion

		#region Nested types

		/// <summary>
		/// The states of the container.
		/// </summary>
		private enum DtmState
		{
			Initial,
			ValidState,
			Running,
			CommunicationSet,
			HandlingNotifications,
			Destroying,
			Released
		}

		/// <summary>
		/// Filters keyboard and mouse messages while the container waits on the UI thread.
		/// </summary>
		private sealed class MessageLoopMessageFilter : IMessageFilter
		{
			private const int KeyFirst = 0x100;
			private const int KeyLast = 0x108;
			private const int MouseFirst = 0x200;
			private const int MouseLast = 0x20A;
			private const int NonClientMouseFirst = 0xA1;
			private const int NonClientMouseLast = 0xA9;

			/// <summary>
			/// Returning true discards the message. Key, client mouse and non-client mouse messages
			/// are swallowed while the container waits, and all other messages pass through.
			/// </summary>
			public bool PreFilterMessage(ref Message m)
			{
				if (m.Msg >= KeyFirst && m.Msg <= KeyLast)
				{
					return true;
				}

				if (m.Msg >= MouseFirst && m.Msg <= MouseLast)
				{
					return true;
				}

				return m.Msg >= NonClientMouseFirst && m.Msg <= NonClientMouseLast;
			}
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets a value indicating whether the container is running.
		/// </summary>
		public bool IsRunning => (int)DTMState != (int)DtmState.Initial;

		/// <summary>
		/// Gets the supported functions from the DTM.
		/// </summary>
		public FunctionInfo FunctionInfo => GetFunctionInfoFromDtm(true);

		/// <summary>
		/// Gets the supported report generations from the DTM.
		/// </summary>
		public ReportInfo AvailableReports => GetReportInfoFromDtm();

		/// <summary>
		/// Gets the supported communication channels from the DTM.
		/// </summary>
		public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
		{
			get
			{
				// The result is cached until OnChannelsChanged clears it. An empty list is cached
				// as well.
				lock (_channelInfoSyncObj)
				{
					if (_commChannelInfoBuffer == null)
					{
						_commChannelInfoBuffer = GetCommChannelInfosFromDtm();
					}

					return _commChannelInfoBuffer;
				}
			}
		}

		/// <summary>
		/// Gets the container channel proxies.
		/// </summary>
		public ICommChannelProxyList CommChannelProxies => CreateCommChannelProxy();

		/// <summary>
		/// Gets a value indicating whether a Ui is opened by this container.
		/// </summary>
		public bool HasOpenGui => _uiContainerFdt3List.Count > 0;

		/// <summary>
		/// Gets or sets the DtmTag of the DTM container.
		/// Set operation is supported.
		/// </summary>
		public string DtmTag
		{
			get
			{
				return DtmData.XmlParameterTag;
			}

			set
			{
				SetDtmTag(value, true);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the label of the device types and DTM appears in windows and lists.
		/// </summary>
		public bool ShowIdentificationArea
		{
			get => _showIdentificationArea;
			set => _showIdentificationArea = value;
		}

		/// <summary>
		/// Gets the supported online transfer type by the DTM.
		/// </summary>
		public SupportedTransfer SupportedOnlineTransfer => GetSupportedOnlineTransferFromDtm();

		/// <summary>
		/// Gets an FDT 3.0 framecallback.
		/// </summary>
		public IFrame FrameCallback => _frameCallback ?? (_frameCallback = new FrameCallback(this));

		/// <summary>
		/// Gets a value indicating whether the parent DTM is activated or offline.
		/// </summary>
		public bool HasActiveParent
		{
			get
			{
				var topologyNodeFrameworkObject = GetDevTopoNode();

				// A node that is not found counts as having no active parent. The same rule
				// applies to children.
				return topologyNodeFrameworkObject != null &&
					   topologyNodeFrameworkObject.ParentNodes.Any(x => _lifeTimeCallback.IsDtmActive(x.SystemTag));
			}
		}

		/// <summary>
		/// Gets a value indicating whether a child DTM exists which is activated or online.
		/// </summary>
		public bool HasActiveChild
		{
			get
			{
				var nodeFrameworkObject = GetDevTopoNode();
				return nodeFrameworkObject != null && nodeFrameworkObject.ChildNodes.Any(x => _lifeTimeCallback.IsDtmActive(x.SystemTag));
			}
		}

		/// <summary>
		/// Gets a value indicating whether the DTM supports scanning of device addresses via the <see cref="IHardwareInformation"/> interface.
		/// </summary>
		public bool SupportsHardwareScan => Dtm.HardwareInformation != null;

		/// <summary>
		/// Gets a value indicating whether a bus address scan is in progress.
		/// </summary>
		public bool IsScanningForHardware => _scanOfBusAdrAsyncResult != null;

		/// <summary>
		/// Gets a value indicating whether the Dtm may be unloaded.
		/// </summary>
		protected override bool CanBeDisposed
		{
			get
			{
				// Each check below keeps the DTM loaded. The order only affects which reason
				// applies first.
				if (DtmData.HasActiveTransaction)
				{
					// we have active transactions (but forgot to rollback the transaction),
					// then we cannot remove this data from memory
					return false;
				}

				if (HasOpenGui)
				{
					// there are open GUI(s),
					// then we cannot stop the DTM
					return false;
				}

				if (_childDtmEventDispatcher.HasRunningCallbackJob(SystemTag))
				{
					// this DTM has running event forwarder jobs,
					// then we cannot remove the DTM
					return false;
				}

				var fdt3DtmState = Fdt3DtmState;

				// Initial, CommunicationAllowed and HandleNotifications block the release. All
				// other states allow it.
				if (fdt3DtmState == Fdt3DtmState.Initial || fdt3DtmState == Fdt3DtmState.CommunicationAllowed || fdt3DtmState == Fdt3DtmState.HandleNotifications)
				{
					// this DTM IS NOT in a valid state,
					// then we cannot release this DTM
					return false;
				}

				return true;
			}
		}

		#endregion

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Code Quality", "CA1822:Mark members as static", Justification = "Instance method will be extended with DTM project features.")]
		private ITopologyNode GetDevTopoNode()
		{
			return _dtmRuntimeTopology.FindNodeWithPreliminary(DtmId);
		}

		#region IDisposable members

		/// <summary>
		/// Disposes this object.
		/// </summary>
		public void Dispose()
		{
			// The transfer wait events are disposed and set to null, and the completion callbacks
			// check for null before setting them.
			if (_manualUploadOpFinish != null)
			{
				_manualUploadOpFinish.Dispose();
				_manualUploadOpFinish = null;
			}

			if (_manualDownloadOpFinish != null)
			{
				_manualDownloadOpFinish.Dispose();
				_manualDownloadOpFinish = null;
			}

			if (_configureState != null)
			{
				_configureState.Close();
			}

			if (_initializedState != null)
			{
				_initializedState.Close();
			}

			if (_createdState != null)
			{
				_createdState.Close();
			}

			if (_validState != null)
			{
				_validState.Close();
			}

			IocContainer.Dispose();
		}

		#endregion // IDisposable members

		#region IDtmContainerFdt3 members

		/// <summary>
		/// Executes a function of this DTM.
		/// </summary>
		/// <param name="function">The function to execute.</param>
		/// <param name="args">The function arguments.</param>
		public void ExecuteCommandFunction(CommandFunction function, FdtList<FunctionArgument> args)
		{
			var logMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ExecutingICommandFunction, function.Label);
			LogEvent(LogEventTypeEnum.Information, logMessage);

			ICommandFunction commandFunction = Dtm.CommandFunction;

			if (commandFunction == null)
			{
				const string error = "The DTM does not offer us an ICommandFunction object.  We cannot execute the function.";
				LogEvent(LogEventTypeEnum.Error, error);

				// The function is rejected when the DTM has no command function interface. The
				// error is logged, then thrown.
				throw new DTMException(this, DtmId, error);
			}

			InvokeExecuteFunctionJob(commandFunction, function.FunctionId, args);
		}

		/// <summary>
		/// Opens a file or URL in associated application of the operating system.
		/// </summary>
		/// <param name="function">The execute document function to execute.</param>
		/// <exception cref="ArgumentNullException">Is thrown when <paramref name="function"/> is a null reference.</exception>
		public void ExecuteDocumentFunction(DocumentFunction function)
		{
			if (function == null)
			{
				throw new ArgumentNullException(nameof(function));
			}

			var uri = function.Document != null && function.Document.PathOrUrl != null ? function.Document.PathOrUrl.ToString() : "N/A";
			var logString = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmContainerExecuteDocumentFunctionOpenDocument, uri);
			LogEvent(LogEventTypeEnum.Information, logString);

			// When there is no document or path, the method logs "N/A" and returns without opening
			// anything.
			if (function.Document == null || function.Document.PathOrUrl == null)
			{
				return;
			}

			// ReSharper disable once ObjectCreationAsStatement
			new Process
			{
				StartInfo = { UseShellExecute = true, FileName = function.Document.PathOrUrl.ToString() }
			}.Start();
		}

		/// <summary>
		/// Generates a report brochure from the DTM.
		/// The function blocks until the report is generated.
		/// </summary>
		/// <param name="reportId">The report id of the report item which shall be generated.</param>
		/// <param name="storageDirectory">The directory where the report brochure shall be stored.</param>
		/// <returns>
		/// Returns the file name of the generated report brochure.
		/// </returns>
		/// <exception cref="ArgumentNullException">
		/// Is thrown if the value of the parameter <paramref name="storageDirectory"/> is null.
		/// </exception>
		/// <exception cref="InvalidOperationException">
		/// Is thrown if value of the parameter <paramref name="reportId"/> is unknown.
		/// </exception>
		public string GetReport(int reportId, Uri storageDirectory)
		{
			if (storageDirectory == null)
			{
				throw new ArgumentNullException(nameof(storageDirectory), DtmRuntimeFdt3Resources.ArgumentNullExceptionStorageDirectoryIsNull);
			}

			// This only works after AvailableReports has filled _reportBuffer. Before that, every
			// report id is rejected.
			if (_reportBuffer == null || GetExecutableReportItem(_reportBuffer.AvailableReports, reportId) == null)
			{
				throw new InvalidOperationException(DtmRuntimeFdt3Resources.InvalidOperationExceptionSpecifiedReportDoesNotExist);
			}

			try
			{
				var logMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.CallIReportingGenerateReport, reportId);
				LogEvent(LogEventTypeEnum.Information, logMessage);

				OnDtmProgressOperationStarted();

				IReporting reporting = Dtm.Reporting;

				// This call blocks until the report is done. On success the progress operation is
				// stopped by FinishedReportGeneration, and on failure by the catch block below.
				return reporting.EndGenerateReport(reporting.BeginGenerateReport(reportId, storageDirectory, (state, args) => RaiseDtmProgressEvent(state.PercentComplete, state.Message, false), FinishedReportGeneration, null));
			}
			catch (Exception ex)
			{
				OnDtmProgressOperationStopped();

				throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.RuntimeFrameExceptionGeneratingReportFailed, ex);
			}
		}

		/// <summary>
		/// Starts the DTM. This function creates the new object of the DTM.
		/// This function could be called only in the state Initial.
		/// </summary>
		/// <exception cref="Exception"> Thrown if the function could no complete successfully.</exception>
		public void StartDtm()
		{
			var doWork = false;
			// The state check and the switch to ValidState happen under _syncObj, so only the
			// first caller in Initial does the start work. Later callers in ValidState only check
			// the installation again.
			lock (_syncObj)
			{
				if (_dtmState == DtmState.Initial)
				{
					_dtmState = DtmState.ValidState;
					doWork = true;

					// The type info is refreshed from the catalog before the installation check,
					// so a DTM that is missing its reference can still be found.
					CheckTypeInfoRef();

					ValidateDtmIsInstalled();
				}
				else
				{
					if (_dtmState == DtmState.ValidState)
					{
						ValidateDtmIsInstalled();
					}
				}
			}

			if (!doWork)
			{
				return;
			}

			lock (_syncState)
			{
				LogEvent(LogEventTypeEnum.Verbose, DtmRuntimeFdt3Resources.Fdt2DtmContainerStartDtmStartingDtm);

				StateFromInitialToCreated();

				// The steps run in a fixed order: Created to Initialized with the frame callback,
				// a default tag, the GUI label, then Running. The Running step uses the creation
				// and clone flags, so it must come after the earlier steps.
				var startDtm = new Action(()=>
				{
					lock (_syncState)
					{
						StateFromCreatedToInitialized(FrameCallback);

						// The tag is set without a GUI update, because the label is set right
						// after from the same data.
						if (string.IsNullOrEmpty(DtmTag))
						{
							// set proper start value
							SetDtmTag(DtmData.DeviceTypeInfo.Name, false);
						}

						SetSystemGuiLabel();

						StateFromInitializedToRunning(_createParameters, _cloneParameters, _cloneMapping);
						// Creation and clone data apply only to the first transition into Running.
						// They are cleared here, so a later restart does not recreate or re-clone
						// the parameters.
						DtmData.ChildIdMapping = null; // no longer needed -> clean up
						((IFlushable)DtmData).Flush(); // some settings like DeviceTag and MastertFlag are changed during creating -> save them

						_createParameters = false;
						_cloneParameters = false;
						_cloneMapping = null;
					}
				});

				var accessRequired = false;
				var synContext = IocContainer.Resolve<ISynchronizationContext>(false);

				if (synContext != null)
				{
					accessRequired = synContext.HasAccess;
				}

				// A caller with UI access must not block while the DTM starts, so the start runs
				// on the thread pool. Errors there are only logged and never reach this caller.
				// Callers without UI access run the start inline and get exceptions directly.
				if (accessRequired)
				{
					ThreadPool.QueueUserWorkItem((_) =>
					{
						try
						{
							startDtm();
						}
						catch (Exception ex)
						{
							var message = string.Format(Fdt2DtmContainerResources.Fdt2DtmContainerErrorDuringAsyncStartDtm, ex.Message);
							LogEvent(LogEventTypeEnum.Error, message, ex);
						}
					});
				}
				else
				{
					startDtm();
				}
			}
		}

		/// <summary>
		/// Waits for the container that awaits the start request (initialization without transaction).
		/// </summary>
		/// <param name="awaitTransaction">Return only if the DTM is running otherwise return if the DTM awaits the transaction</param>
		/// <returns>True if the expected condition are reached</returns>
		public bool WaitForStarted(bool awaitTransaction = false)
		{
			// This waits on _createdState when awaitTransaction is true and on _configureState
			// otherwise. The state is then read again, because the gates also open during destroy
			// and release.
			WaitForState(awaitTransaction);
			var expected = awaitTransaction ? Fdt3DtmState.AwaitTransaction : Fdt3DtmState.Running;
			var current = Fdt3DtmState;
			// This check relies on the declaration order of Fdt3DtmState. Any state from the
			// expected one up to, but not including, Destroying counts as started. For example,
			// CommunicationAllowed satisfies a wait for Running.
			return current >= expected && current < Fdt3DtmState.Destroying;
		}

		/// <summary>
		/// Waits for the container that awaits to release.
		/// </summary>
		public bool WaitForReleased()
		{
			return WaitForStateChange() == DtmState.Released;
		}

		/// <summary>
		/// Set the active bus address instance information to all proxies, which are connected to the new bus address instance.
		/// </summary>
		/// <param name="busAddress">Bus address.</param>
		/// <param name="busInstance">Bus instance.</param>
		public void SetActiveBusAddressInstance(string busAddress, string busInstance)
		{
		}

		/// <summary>
		/// Closes all GUIs of this container if they are open.
		/// </summary>
		/// <param name="asyncExec">If true then the method waits until all close jobs are finished and reports failures.</param>
		/// <param name="ignoreError">If true then all open uis will be tried to close and any occurring errors are ignored.</param>
		public void CloseAllGuis(bool asyncExec, bool ignoreError)
		{
			List<DtmUiContainerAsyncCloseJobFdt3> memberList = new List<DtmUiContainerAsyncCloseJobFdt3>();
			bool atLeastOneUiCouldNotBeClosed = false;
			bool atLeastOneUiWasAlreadyClosed = false;

			List<IDtmUiContainerFdt3> uiList;

			// The list is copied under the lock because close jobs remove entries through
			// OnUiContainerClosed while the loop runs.
			lock (_syncObj)
			{
				uiList = new List<IDtmUiContainerFdt3>(_uiContainerFdt3List);
			}

			foreach (var dtmUi in uiList)
			{
				try
				{
					var dtmUiCloseJob = new DtmUiContainerAsyncCloseJobFdt3(dtmUi);
					dtmUiCloseJob.Start(ignoreError, null);
					memberList.Add(dtmUiCloseJob);
				}
				catch (ExceptionsFdt3.FdtInvalidStateException)
				{
					atLeastOneUiWasAlreadyClosed = true;
				}
				catch (Exception)
				{
					atLeastOneUiCouldNotBeClosed = true;
				}
			}

			// Despite its name, asyncExec makes this method wait for every close job. A user abort
			// counts as "still open".
			if (asyncExec)
			{
				var uiStillOpen = false;
				foreach (var uiToClose in memberList)
				{
					if (uiToClose.WaitForFinish().Result == CloseJobResultFdt3.CloseResult.UserAborted)
					{
						uiStillOpen = true;
					}
				}

				if (!ignoreError && (uiStillOpen || atLeastOneUiWasAlreadyClosed || atLeastOneUiCouldNotBeClosed))
				{
					throw new DTMException(this, DtmId, DtmRuntimeFdt3Resources.DtmExceptionAtLeastOneUiCouldNotBeClosed);
				}
			}
		}

		/// <summary>
		/// Forwards the address info changed notification of a child to this DTM.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		/// <param name="protocolId">The protocol id.</param>
		/// <param name="triggerDataChanged">"true" if the data changed event shall be triggered when the data is locked by another party.</param>
		private void AddAddressInfoChangedJob(Guid childDtmSystemTag, Guid protocolId, bool triggerDataChanged)
		{
			var lockable = (ILockable)DtmData;

			// Address changes are forwarded only when this container holds the lock or nobody
			// does. Otherwise the change is deferred through a data changed event that carries
			// AddressInfoChangedRequestId.
			if (lockable.HoldsLock || !lockable.IsLocked)
			{
				IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

				if (childDtmEvents != null)
				{
					LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IChildDtmEventsAddressInfoChangedCall);
					childDtmEvents.AddressInfoChanged(childDtmSystemTag, protocolId);
				}
			}
			else
			{
				LogEvent(LogEventTypeEnum.Information, DtmContainerResources.DTMPersistence034);

				if (triggerDataChanged)
				{
					DtmData.TriggerDataChangedEvent(AddressInfoChangedRequestId, DtmId);
				}
			}
		}

		/// <summary>
		/// Request destroy from DtmProxyContainer's.
		/// </summary>
		/// <param name="asyncExec">Container release is started in synchronous (False) or asynchronous (True) way.</param>
		/// <exception cref="RuntimeFrameException">Thrown if release failed during DTM shutdown.</exception>
		/// <exception cref="RuntimeFrameException">Thrown if free job is running for any plugin-container.</exception>
		/// <exception cref="RuntimeFrameException">Thrown if App-User-Container is busy.</exception>
		public void DisposeRequest(bool asyncExec)
		{
			// In synchronous mode each blocking condition throws. In asynchronous mode it is only
			// logged as a warning, and the release goes on.
			if (DtmData.HasActiveTransaction)
			{
				// DTM provides any active transactions (but has forgotten to rollback the transaction)
				if (!asyncExec)
				{
					throw new RuntimeFrameException(this, DtmRuntimeFdt3Resources.DTMStateMachine068WithActiveTransaction);
				}

				LogEvent(LogEventTypeEnum.Warning, DtmRuntimeFdt3Resources.DTMStateMachine068WithActiveTransaction);
			}

			if (_childDtmEventDispatcher.HasRunningCallbackJob(SystemTag))
			{
				// this DTM has running event forwarder jobs
				if (!asyncExec)
				{
					throw new RuntimeFrameException(this, DtmRuntimeFdt3Resources.DTMStateMachine068WithRunningCallbackJob);
				}

				LogEvent(LogEventTypeEnum.Warning, DtmRuntimeFdt3Resources.DTMStateMachine068WithRunningCallbackJob);
			}

			if (IsBusy)
			{
				// DTM is busy
				if (!asyncExec)
				{
					throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DTMStateMachine068, DtmContainerResources.DTMContainer061));
				}

				LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMContainer062);
			}

			// This cast comparison relies on the order of DtmState. CommunicationSet,
			// HandlingNotifications, Destroying and Released all count as online or later here.
			if ((int)DTMState >= (int)DtmState.CommunicationSet)
			{
				((ITopology) _dtmRuntimeTopology).SetDtmOffline(DtmId, asyncExec);
			}

			// Errors from closing GUIs are ignored when asyncExec is true and thrown otherwise,
			// because asyncExec is passed in as ignoreError.
			CloseAllGuis(true, asyncExec);

			if (ClientReferences.HasReference)
			{
				if (!asyncExec)
				{
					var line = System.Environment.NewLine;
					var def = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DTMStateMachine068, DtmContainerResources.DTMContainer059);
					var message = string.Format(CultureInfo.InvariantCulture, "{0}{1}{2}", def, line, string.Join(line, ClientReferences.GetReferenceInfo()));
					throw new DTMStillInUseException(this, DtmId, message);
				}

				LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMContainer060);
			}

			if (!IsFreeJobFinished())
			{
				if (!asyncExec)
				{
					throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DTMStateMachine068, DtmContainerResources.DTMContainer066));
				}

				LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMContainer067);
			}

			// No Gui is open, subsequent start of a GUI closes the container
			// This is why we need to check for open GUIs again
			if (!HasOpenGui)
			{
				ReleaseContainerAtEnd(asyncExec);
			}
		}

		/// <summary>
		/// Releases a container request.
		/// </summary>
		/// <returns>Returns true when released and false if the container is still valid.</returns>
		public bool Release()
		{
			return ReleaseContainerAtEnd(false);
		}

		/// <summary>
		/// Logs a DTM event.
		/// </summary>
		/// <param name="eventType">Type of the event.</param>
		/// <param name="message">A descriptive message.</param>
		/// <param name="dataParameters">Custom data provided with the log event.</param>
		public void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] dataParameters)
		{
			var logEvent = new LogEvent
			{
				Type = eventType,
				Source = InternalModuleInfo.ModuleName,
				DtmId = DtmId,
				DtmSystemGuiLabel = DtmData.XmlParameterTag,
				Message = message,
				Data = dataParameters
			};

			LogEvent(logEvent);
		}

		/// <summary>
		/// Get process data information from DTM.
		/// </summary>
		/// <param name="identifier">The ID identifier.</param>
		/// <returns>
		/// Returns process information from DTM.
		/// </returns>
		public ProcessDataInfo GetProcessDataInfo(Guid identifier)
		{
			LogEvent(LogEventTypeEnum.Verbose, DtmRuntimeFdt3Resources.FdtDtmIoGetProcessDataCall);

			ProcessDataInfo processData = null;
			IProcessData temp = Dtm.ProcessData;
			if (temp != null)
			{
				processData = temp.EndGetProcessData(temp.BeginGetProcessData(identifier, null, null));
			}

			return processData;
		}

		/// <summary>
		/// Executes a UI function non-modal asynchronously.
		/// </summary>
		/// <param name="function">The UI function to execute.</param>
		/// <returns>
		/// Returns the id of the UI instance.
		/// </returns>
		public Guid ExecuteUiFunction(UiFunction function)
		{
			return ExecuteUiFunction(function, null, false);
		}

		/// <summary>
		/// Executes a UI function.
		/// </summary>
		/// <param name="function">The UI function to execute.</param>
		/// <param name="asyncExec">True executes the UI function non modal asynchronous. False executes the UI function non modal synchronous and value.</param>
		/// <returns>
		/// Returns the id of the UI instance.
		/// </returns>
		public Guid ExecuteUiFunction(UiFunction function, bool asyncExec)
		{
			return ExecuteUiFunction(function, asyncExec, false);
		}

		/// <summary>
		/// Executes a UI function non-modal synchronous.
		/// </summary>
		/// <param name="function">The UI function to execute.</param>
		/// <param name="createWithOpenWindow">False shows a new window. True use existing window.</param>
		/// <returns>
		/// Returns the id of the UI instance.
		/// </returns>
		public Guid ExecuteUiFunctionSync(UiFunction function, bool createWithOpenWindow)
		{
			return ExecuteUiFunction(function, createWithOpenWindow, true);
		}

		/// <summary>
		/// Executes a UI function modal synchronous.
		/// </summary>
		/// <param name="function">The UI function to execute.</param>
		/// <returns>The function result if the function could be finished in a predefined time; otherwise an empty result.</returns>
		public FunctionResult ExecuteModalUiFunction(UiFunction function)
		{
			FunctionResult result = null;
			ManualResetEvent uiClosedEvent;

			UiFunctionArgs uiFunctionArgs = GetUiFunctionArgs(function);
			IDtmUiContainerFdt3 ui = CreateDtmUiFdt3(uiFunctionArgs);
			uiClosedEvent = new ManualResetEvent(false);

			void OnCloseHandler(Guid senderId, FunctionResult functionResult)
			{
				result = functionResult;
				uiClosedEvent.Set();
			}

			ui.UiClosed += OnCloseHandler;

			ui.Initialize();
			ui.Execute(true);

			// Wait until the UI is closed.
			if (!uiClosedEvent.WaitOne(Settings.GetDtmCloseUiRequestTimeout()))
			{
				return new FunctionResult();
			}

			return result;
		}

		/// <summary>
		/// Try to find a container which contains the invoke id of the specified UI container.
		/// </summary>
		/// <param name="invokeId">The invoke id of the UI container.</param>
		/// <param name="dtmUiContainer">If found a proper container then it is set, otherwise it is null.</param>
		/// <returns>
		/// True if a container with the specified invoke id exists, otherwise false.
		/// </returns>
		public bool TryGetUiContainer(InvokeId invokeId, out IDtmUiContainerFdt3 dtmUiContainer)
		{
			lock (_syncObj)
			{
				dtmUiContainer = _uiContainerFdt3List.Find(x => x.InvokeId == invokeId.Id);
				return dtmUiContainer != null;
			}
		}

		/// <summary>
		/// Check if the given function is enabled.
		/// </summary>
		/// <returns>
		/// True if the function is enabled.
		/// </returns>
		public bool IsFunctionEnabled(int functionId)
		{
			ExecutableFunction function =
				FunctionInfo.FunctionItems.OfType<ExecutableFunction>()
					.FirstOrDefault(id => id.FunctionId == functionId);

			// An id that is unknown to the function info counts as enabled.
			return function != null ? function.Enabled : true;
		}

		/// <summary>
		/// Called when a UI container is closed.
		/// </summary>
		/// <param name="dtmUiContainer">The closed IDtmUiContainer.</param>
		public void OnUiContainerClosed(IDtmUiContainerFdt3 dtmUiContainer)
		{
			lock (_syncObj)
			{
				_uiContainerFdt3List.Remove(dtmUiContainer);
				OnDtmUiClosed(GuidConverter.GuidToString(dtmUiContainer.InvokeId), false);
			}
		}

		/// <summary>
		/// Removes a UI container from the list of open UI containers.
		/// </summary>
		/// <param name="dtmUiContainer">The UI container to remove.</param>
		public void RemoveUiContainer(IDtmUiContainerFdt3 dtmUiContainer)
		{
			lock (_syncObj)
			{
				_uiContainerFdt3List.Remove(dtmUiContainer);
			}
		}

		/// <summary>
		/// Gets a communication channel of the DTM.
		/// </summary>
		/// <param name="id">The identifier of the requested channel.</param>
		/// <returns>
		/// If a channel with the given <paramref name = "id" /> was found it will return it; otherwise null.
		/// </returns>
		public ICommunicationChannel GetCommunicationChannel(string id)
		{
			// This requires the configured state before channels are read.
			CheckConfiguringState();

			lock (_channelInfoSyncObj)
			{
				if (_communicationChannels == null)
				{
					_communicationChannels = GetCommunicationChannelsFromDtm();
				}

				// The DTM offers no channels. A null cache is not stored as a result, so the DTM
				// is asked again on the next call.
				if (_communicationChannels == null)
				{
					return null;
				}

				_communicationChannels.TryGetValue(id, out var retVal);
				return retVal;
			}
		}

		/// <summary>
		/// Goes a DTM online.
		/// </summary>
		/// <param name="connectMode">A value indicating whether to perform a fast (<see cref="ConnectMode.FastOnline"/>) or verified (<see cref="ConnectMode.Online"/>) connect procedure.</param>
		/// <param name="checkMode">A value indicating the device type to check.</param>
		/// <param name="deviceTag">A user defined tag of the device.</param>
		public void GoOnline(ConnectMode connectMode, DeviceTypeCheckMode checkMode, string deviceTag)
		{
			((ITopology) _dtmRuntimeTopology).SetDtmOnline(connectMode, checkMode, base.DtmId, deviceTag);
		}

		/// <summary>
		/// Goes a DTM online.
		/// </summary>
		/// <param name="channelContainer">An object providing the communication channel to use during the go online process.</param>
		/// <param name="connectMode"> A value indicating whether to perform a fast (<see cref="ConnectMode.FastOnline" />) or verified (<see cref="ConnectMode.Online" />) connect procedure.</param>
		/// <param name="checkMode">A value indicating the device type to check.</param>
		public void GoOnline(ICommChannelContainer channelContainer, ConnectMode connectMode, DeviceTypeCheckMode checkMode)
		{
			// Outside Running the request is dropped, and any channel container passed in is
			// disposed so it does not leak.
			if (Fdt3DtmState != Fdt3DtmState.Running)
			{
				channelContainer?.Dispose();
				return;
			}

			if (channelContainer == null)
			{
				StateRunningToCommunicationAllowed(null, connectMode, checkMode);
			}
			else
			{
				var commChannelProxy = IocContainer.Resolve<IDtmInteropManagerFdt3>(true).GetFdt3Channel(channelContainer, SystemTag);
				StateRunningToCommunicationAllowed(commChannelProxy, connectMode, checkMode);
			}
		}

		/// <summary>
		/// Releases a container context reference either the go online go offline lock or both.
		/// </summary>
		/// <param name="goDevOffline">if set to <c>true</c> the dtm run into offline state.</param>
		/// <param name="releaseGoOnlineLock">if set to <c>true</c> status "going online" is released, otherwise it is not released.</param>
		public void GoOffline(bool goDevOffline, bool releaseGoOnlineLock)
		{
			// The state change comes first. The idle wait follows only when the go-online lock is
			// to be released.
			StateCommunicationAllowedToRunning(goDevOffline);

			if (releaseGoOnlineLock)
			{
				WaitForContainerToGoIdle();
			}
		}

		/// <summary>
		/// Called when a child DTM event occured.
		/// </summary>
		/// <param name="dtmEventArgs">The event arguments.</param>
		public void OnChildDtmEvent(ChildDtmEventArguments dtmEventArgs)
		{
			// Unknown event types fall through without any action.
			var childDtmSystemTag = dtmEventArgs.ChildDtmSystemTag;
			var protocolId = dtmEventArgs.ProtocolId;
			var identIdRefList = dtmEventArgs.ChangedItems.ToIdReferenceList();

			switch (dtmEventArgs.Type)
			{
				case ChildDtmEventTypes.AddressInfoChanged:
					AddAddressInfoChangedJob(childDtmSystemTag, protocolId, true);
					break;

				case ChildDtmEventTypes.DeviceDataInfoChanged:
					AddDeviceDataInfoChangedJob(childDtmSystemTag, identIdRefList);
					break;

				case ChildDtmEventTypes.GeneralChildDataChanged:
					AddGeneralChildDataChangedJob(childDtmSystemTag);
					break;

				case ChildDtmEventTypes.InstanceDataInfoChanged:
					AddInstanceDataInfoChangedJob(childDtmSystemTag, identIdRefList);
					break;

				case ChildDtmEventTypes.InstanceDataValueChanged:
					AddInstanceDataValueChangedJob(childDtmSystemTag, identIdRefList);
					break;

				case ChildDtmEventTypes.NetworkDataInfoChanged:
					AddNetworkDataInfoChangedJob(childDtmSystemTag, protocolId, identIdRefList);
					break;

				case ChildDtmEventTypes.ProcessDataChanged:
					AddProcessDataChangedJob(childDtmSystemTag, protocolId, identIdRefList);
					break;
			}
		}

		/// <summary>
		/// Joins the ids of the given identifiers for logging.
		/// </summary>
		/// <param name="identifiers">The identifiers.</param>
		/// <returns>The joined ids.</returns>
		private static string JoinIdentifiers(FdtList<IdReference> identifiers)
		{
			var joined = string.Empty;

			foreach (var identifier in identifiers)
			{
				var id = identifier.Id;
				// For an empty list the result is the empty string. The separator goes only
				// between ids.
				joined = string.IsNullOrEmpty(joined) ? id : joined + IdentifierSeparator + id;
			}

			return joined;
		}

		/// <summary>
		/// Forwards the network data info changed notification of a child to this DTM.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		/// <param name="protocolId">The protocol id.</param>
		/// <param name="subsetIdentifierIdList">The subset identifier identifier list.</param>
		private void AddNetworkDataInfoChangedJob(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> subsetIdentifierIdList)
		{
			IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

			if (childDtmEvents != null)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IChildDtmEventsNetworkDataInfoChangedCall, childDtmSystemTag, protocolId, JoinIdentifiers(subsetIdentifierIdList));
				LogEvent(LogEventTypeEnum.Information, message);
				childDtmEvents.NetworkDataInfoChanged(childDtmSystemTag, protocolId, subsetIdentifierIdList);
			}
		}

		/// <summary>
		/// Forwards the device data info changed notification of a child to this DTM.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		/// <param name="subsetIdentifierIdList">The subset identifier identifier list.</param>
		private void AddDeviceDataInfoChangedJob(Guid childDtmSystemTag, FdtList<IdReference> subsetIdentifierIdList)
		{
			IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

			if (childDtmEvents != null)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IChildDtmEventsDeviceDataInfoChangedCall, childDtmSystemTag, JoinIdentifiers(subsetIdentifierIdList));
				LogEvent(LogEventTypeEnum.Information, message);
				childDtmEvents.DeviceDataInfoChanged(childDtmSystemTag, subsetIdentifierIdList);
			}
		}

		/// <summary>
		/// Forwards the instance data value changed notification of a child to this DTM.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		/// <param name="subsetIdentifierIdList">The subset identifier identifier list.</param>
		private void AddInstanceDataValueChangedJob(Guid childDtmSystemTag, FdtList<IdReference> subsetIdentifierIdList)
		{
			IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

			if (childDtmEvents != null)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IChildDtmEventsInstanceDataValueChangedCall, childDtmSystemTag, JoinIdentifiers(subsetIdentifierIdList));
				LogEvent(LogEventTypeEnum.Information, message);
				childDtmEvents.InstanceDataValueChanged(childDtmSystemTag, subsetIdentifierIdList);
			}
		}

		/// <summary>
		/// Forwards the instance data info changed notification of a child to this DTM.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		/// <param name="subsetIdentifierIdList">The subset identifier identifier list.</param>
		private void AddInstanceDataInfoChangedJob(Guid childDtmSystemTag, FdtList<IdReference> subsetIdentifierIdList)
		{
			IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

			if (childDtmEvents != null)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IChildDtmEventsInstanceDataInfoChangedCall, childDtmSystemTag, JoinIdentifiers(subsetIdentifierIdList));
				LogEvent(LogEventTypeEnum.Information, message);
				childDtmEvents.InstanceDataInfoChanged(childDtmSystemTag, subsetIdentifierIdList);
			}
		}

		/// <summary>
		/// Forwards the process data changed notification of a child to this DTM.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		/// <param name="protocolId">The protocol id.</param>
		/// <param name="subsetIdentifierIdList">The subset identifier identifier list.</param>
		private void AddProcessDataChangedJob(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> subsetIdentifierIdList)
		{
			IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

			if (childDtmEvents != null)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IChildDtmEventsProcessDataInfoChangedCall, childDtmSystemTag, protocolId, JoinIdentifiers(subsetIdentifierIdList));
				LogEvent(LogEventTypeEnum.Information, message);
				childDtmEvents.ProcessDataInfoChanged(childDtmSystemTag, protocolId, subsetIdentifierIdList);
			}
		}

		/// <summary>
		/// Add general child data changed job.
		/// </summary>
		/// <param name="childDtmSystemTag">The child DTM system tag.</param>
		private void AddGeneralChildDataChangedJob(Guid childDtmSystemTag)
		{
			// Unlike the other forwarders, failures here are caught and logged as Critical instead
			// of being passed up to the dispatcher.
			try
			{
				IFdt3ChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;

				if (childDtmEvents != null)
				{
					// forward event to the parent DTM
					LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IChildDtmEventsGeneralChildDataChangedCall);
					childDtmEvents.GeneralChildDataChanged(childDtmSystemTag);
				}
			}
			catch (Exception ex)
			{
				string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.AddressInfoChangedEventJobExceptionWhileForwardingNotificationToParent, ex);
				LogEvent(LogEventTypeEnum.Critical, message, ex);
			}
		}

		/// <summary>
		/// Raise the dtm progress event.
		/// </summary>
		/// <param name="percentComplete">The complete progress percentage.</param>
		/// <param name="message">The message to display.</param>
		/// <param name="isManual">Indicator whether it's a manual or ad-hoc operation.</param>
		public void RaiseDtmProgressEvent(int percentComplete, string message, bool isManual)
		{
			_dtmContainerEvents.OnDtmProgress(this, DtmId, percentComplete, message, isManual);
		}

		/// <summary>
		/// Sets the system GUI label.
		/// </summary>
		public void SetSystemGuiLabel()
		{
			// step 1: try to get a preliminary tag from the environment GUI
			var dtmTag = GetSystemGuiLabelFromEnvironmentGui();

			if (string.IsNullOrEmpty(dtmTag))
			{
				// step 2: otherwise use the DTM tag of the DTM instance
				dtmTag = DtmTag;
			}

			// set the label in the Dtm
			try
			{
				// The label is skipped when no DTM object exists. A failure while setting it is
				// wrapped in DTMException.
				if (Dtm != null)
				{
					var logString = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IDtmSystemGuiLabelSetting, dtmTag);
					LogEvent(LogEventTypeEnum.Information, logString);
					Dtm.DtmSystemGuiLabel = dtmTag;
				}
			}
			catch (Exception ex)
			{
				throw new DTMException(this, DtmId, DtmRuntimeFdt3Resources.DtmExceptionSetDtmSystemGuiLabelFailed, ex);
			}
		}

		/// <summary>
		/// Get the DTM container ID as user friendly tag name (DTM system GUI label) by the EnvironmentGui.
		/// </summary>
		/// <returns>A user friendly tag name.</returns>
		public string GetSystemGuiLabelFromEnvironmentGui()
		{
			if (Environment != null && Environment.EnvironmentGui != null)
			{
				// Any failure of the environment GUI is treated as "no caption".
				try
				{
					return Environment.EnvironmentGui.GetWindowCaption(DtmId, null, false);
				}
				catch
				{
				}
			}

			return null;
		}

		/// <summary>
		/// Register a DtmUiContainer at the DtmUiManagement of the Dtm.
		/// </summary>
		/// <param name="dtmUiContainer">The ui container to be registered.</param>
		public void RegisterDtmUi(IDtmUiContainerFdt3 dtmUiContainer)
		{
			LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDtmUiManagementRegisterUserInterfaceCall);
			Dtm.DtmUiManagement.RegisterUserInterface(dtmUiContainer.Function.FunctionId, dtmUiContainer.InvokeId);
		}

		/// <summary>
		/// UnRegister a DtmUiContainer from the DtmUiManagement of the Dtm.
		/// </summary>
		/// <param name="dtmUiContainer">The ui container to be unregistered.</param>
		public void UnregisterDtmUi(IDtmUiContainerFdt3 dtmUiContainer)
		{
			LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDtmUiManagementUnregisterUserInterfaceCall);
			Dtm.DtmUiManagement.UnregisterUserInterface(dtmUiContainer.InvokeId);
		}

		/// <summary>
		/// Checks the upload and download operations are running.
		/// </summary>
		private bool CheckManualDataTransferRunning()
		{
			return _isContainerDataTransfer || _isDtmDataTransfer;
		}

		/// <summary>
		/// Calls the online operation's ReadDataFromDevice method.
		/// </summary>
		public void UploadParameters()
		{
			GoOnlineIfDeviceIsOffline();

			if (!IsDataTransferFunctionSupported())
			{
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions058);
			}

			if (CheckManualDataTransferRunning())
			{
				LogEvent(LogEventTypeEnum.Critical, DtmContainerResources.DTMContainer024);
				throw new InvalidOperationException(DtmContainerResources.DTMContainer024);
			}

			if (IsBusy)
			{
				LogEvent(LogEventTypeEnum.Critical, DtmContainerResources.DTMContainer064);
				throw new InvalidOperationException(DtmContainerResources.DTMContainer064);
			}

			// The flag is set before the asynchronous call so that a second upload or download is
			// refused at once. Every failure path clears the flag again.
			_isContainerDataTransfer = true;
			_cancelReadDataFromDev = false;
			IOnlineOperation iOnlineOp = Dtm.OnlineOperations;

			try
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IOnlineOperationBeginReadDataFromDeviceCall);
				// The event is reset before the operation starts and is set again on every
				// completion or failure path, so waiters for the upload are always released.
				_manualUploadOpFinish.Reset();

				OnDtmProgressOperationStarted();

				// The completion callback may run on another thread, or may already have run
				// before this call returns.
				_readDataFromDevAsyncResult = iOnlineOp.BeginReadDataFromDevice((state, args) => RaiseDtmProgressEvent(state.PercentComplete, state.Message, true), (asyncResult) =>
				{
					bool success = false;

					try
					{
						LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IOnlineOperationEndReadDataFromDeviceCall);
						Dtm.OnlineOperations.EndReadDataFromDevice(asyncResult);
						success = true;
						LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.LogEventSuccessEndReadDataFromDevice);
					}
					catch (ExceptionsFdt3.FdtOperationCancelledException)
					{
						LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IOnlineOperationEndReadDataFromDeviceCanceled);
					}
					catch (ExceptionsFdt3.FdtOperationFailedException ex)
					{
						var innerEx = ex.InnerException;

						// This walks to the innermost exception, and that exception picks the log
						// message. When there is no inner exception, nothing specific is logged.
						while (innerEx != null)
						{
							if (innerEx.InnerException == null)
							{
								break;
							}

							innerEx = innerEx.InnerException;
						}

						if (innerEx is ExceptionsFdt3.FdtOperationFailedException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtOperationFailedException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtDeviceTypeNotSupportedException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtDeviceTypeNotSupportedException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtOperationCancelledException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtOperationCancelledException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtCommunicationErrorException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtCommunicationErrorException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtConnectRefusedException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtConnectRefusedException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtInvalidUserPermissionsException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtInvalidUserPermissionsException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtLockDatasetException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtLockDatasetException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtCommitTransactionFailedException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtCommitTransactionFailedException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtConnectionAbortedException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtConnectionAbortedException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtInvalidReferenceException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtInvalidReferenceException, innerEx);
						}
						else if (innerEx is ExceptionsFdt3.FdtInvalidStateException)
						{
							LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFdtInvalidStateException, innerEx);
						}
					}
					catch (Exception ex)
					{
						LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFailed, ex);
					}
					finally
					{
						// This runs before the finished event, so IsBusy-style checks and cancel
						// requests no longer see a running operation.
						_readDataFromDevAsyncResult = null;
						RaiseDtmProgressEvent(100, string.Empty, false);
						OnDtmProgressOperationStopped();
					}

					// A cancelled upload raises no finished event. Only uncancelled runs report
					// success or failure.
					if (!_cancelReadDataFromDev)
					{
						_dtmContainerEvents.OnDtmUploadFinished(this, DtmId, success);
					}

					_cancelReadDataFromDev = false;
					_isContainerDataTransfer = false;
					SetDtmBusyState(false);

					if (_manualUploadOpFinish != null)
					{
						_manualUploadOpFinish.Set();
					}
				}, null);
			}
			catch (Exception ex)
			{
				OnDtmProgressOperationStopped();

				_readDataFromDevAsyncResult = null;
				_manualUploadOpFinish.Set();
				_isContainerDataTransfer = false;
				LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.ReadDataFromDeviceFailed, ex);

				throw new DTMUploadParameterException(this, DtmId, DtmRuntimeFdt3Resources.ReadDataFromDeviceFailed);
			}

			// The busy state is set only if the operation is still running. If the completion
			// callback already ran synchronously, it has cleared the flags and the busy state must
			// stay off.
			if (CheckManualDataTransferRunning())
			{
				SetDtmBusyState(true);
			}
		}

		/// <summary>
		/// Calls the online operation's WriteDataToDevice method.
		/// </summary>
		public void DownloadParameters()
		{
			GoOnlineIfDeviceIsOffline();

			// Download needs Output or InputOutput support, and the upload check needs Input or
			// InputOutput.
			if (!IsParameterUploadFunctionSupported())
			{
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions059);
			}

			if (CheckManualDataTransferRunning())
			{
				LogEvent(LogEventTypeEnum.Critical, DtmContainerResources.DTMContainer024);
				throw new InvalidOperationException(DtmContainerResources.DTMContainer024);
			}

			if (IsBusy)
			{
				LogEvent(LogEventTypeEnum.Critical, DtmContainerResources.DTMContainer064);
				throw new InvalidOperationException(DtmContainerResources.DTMContainer064);
			}

			_isDtmDataTransfer = true;
			_cancelWriteDataToDev = false;
			IOnlineOperation onlineOp = Dtm.OnlineOperations;

			try
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IOnlineOperationBeginWriteDataToDeviceCall);
				_manualDownloadOpFinish.Reset();

				OnDtmProgressOperationStarted();

				// Completion is handled in OnCompleteWriteDataToDevice, which mirrors the upload
				// callback.
				_writeDataToDevAsyncResult = onlineOp.BeginWriteDataToDevice((state, args) => RaiseDtmProgressEvent(state.PercentComplete, state.Message, true), OnCompleteWriteDataToDevice, null);
			}
			catch (Exception ex)
			{
				OnDtmProgressOperationStopped();

				_writeDataToDevAsyncResult = null;
				_manualDownloadOpFinish.Set();
				_isDtmDataTransfer = false;
				LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFailed, ex);

				throw new DTMDownloadParameterException(this, DtmId, DtmRuntimeFdt3Resources.WriteDataToDeviceFailed);
			}

			// This follows the same rule as for upload: the busy state is not set again if the
			// completion callback already ran.
			if (CheckManualDataTransferRunning())
			{
				SetDtmBusyState(true);
			}
		}

		/// <summary>
		/// Cancels a running read or write operation of the DTM.
		/// </summary>
		public bool CancelOperation()
		{
			// This throws when no manual transfer is running, or when neither asynchronous handle
			// exists yet.
			if (!CheckManualDataTransferRunning() || _readDataFromDevAsyncResult == null && _writeDataToDevAsyncResult == null)
			{
				throw new InvalidOperationException(DtmContainerResources.DTMContainer023);
			}

			if (_readDataFromDevAsyncResult != null)
			{
				Dtm.OnlineOperations.CancelReadDataFromDevice(_readDataFromDevAsyncResult);
				// The flag is set after the cancel request and suppresses the finished event in
				// the completion callback.
				_cancelReadDataFromDev = true;
			}

			if (_writeDataToDevAsyncResult != null)
			{
				Dtm.OnlineOperations.CancelWriteDataToDevice(_writeDataToDevAsyncResult);
				_cancelWriteDataToDev = true;
			}

			return true;
		}

		/// <summary>
		/// Called when the <see cref="IOnlineOperation.BeginWriteDataToDevice"/> operation is ended.
		/// </summary>
		/// <param name="iAsyncResult">Object that holds state information for this asynchronous operation.</param>
		private void OnCompleteWriteDataToDevice(IAsyncResult iAsyncResult)
		{
			bool success = false;

			try
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IOnlineOperationEndWriteDataToDeviceCall);
				Dtm.OnlineOperations.EndWriteDataToDevice(iAsyncResult);
				success = true;
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.LogEventSuccessEndWriteDataToDevice);
			}
			catch (ExceptionsFdt3.FdtOperationCancelledException)
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IOnlineOperationEndWriteDataToDeviceCanceled);
			}
			catch (ExceptionsFdt3.FdtOperationFailedException ex)
			{
				var innerEx = ex.InnerException;

				while (innerEx != null)
				{
					if (innerEx.InnerException == null)
					{
						break;
					}

					innerEx = innerEx.InnerException;
				}

				if (innerEx is ExceptionsFdt3.FdtOperationFailedException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtOperationFailedException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtDeviceTypeNotSupportedException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtDeviceTypeNotSupportedException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtOperationCancelledException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtOperationCancelledException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtCommunicationErrorException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtCommunicationErrorException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtConnectRefusedException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtConnectRefusedException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtInvalidUserPermissionsException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtInvalidUserPermissionsException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtLockDatasetException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtLockDatasetException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtCommitTransactionFailedException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtCommitTransactionFailedException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtConfigurationErrorException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtConfigurationErrorException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtNoWriteAccessException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtNoWriteAccessException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtConnectionAbortedException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtConnectionAbortedException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtInvalidReferenceException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtInvalidReferenceException, innerEx);
				}
				else if (innerEx is ExceptionsFdt3.FdtInvalidStateException)
				{
					LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFdtInvalidStateException, innerEx);
				}
			}
			catch (Exception ex)
			{
				LogEvent(LogEventTypeEnum.Critical, DtmRuntimeFdt3Resources.WriteDataToDeviceFailed, ex);
			}
			finally
			{
				_writeDataToDevAsyncResult = null;
				RaiseDtmProgressEvent(100, string.Empty, false);
				OnDtmProgressOperationStopped();
			}

			// A cancelled download raises no finished event.
			if (!_cancelWriteDataToDev)
			{
				_dtmContainerEvents.OnDtmDownloadFinished(this, DtmId, success);
			}

			_cancelWriteDataToDev = false;
			_isDtmDataTransfer = false;
			SetDtmBusyState(false);

			if (_manualDownloadOpFinish != null)
			{
				_manualDownloadOpFinish.Set();
			}
		}

		/// <summary>
		/// Checks if parameter upload function is supported
		/// </summary>
		private bool IsDataTransferFunctionSupported()
		{
			SupportedTransfer supportedTransfer = SupportedOnlineTransfer;
			return supportedTransfer == SupportedTransfer.Input || supportedTransfer == SupportedTransfer.InputOutput;
		}

		/// <summary>
		/// Checks if parameter download function is supported
		/// </summary>
		private bool IsParameterUploadFunctionSupported()
		{
			SupportedTransfer supportedTransfer = SupportedOnlineTransfer;
			return supportedTransfer == SupportedTransfer.Output || supportedTransfer == SupportedTransfer.InputOutput;
		}

		/// <summary>
		/// Scans for hardware.
		/// </summary>
		/// <param name="scanResultHandler">The callback handler to retrieve the scan result.</param>
		public void ScanHardware(DTMScanResultHandler scanResultHandler)
		{
			if (scanResultHandler == null)
			{
				throw new ArgumentNullException(nameof(scanResultHandler), DtmRuntimeFdt3Resources.DTMProxy070);
			}

			if (!SupportsHardwareScan)
			{
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt3Resources.DTMProxy069);
			}

			if (IsBusy)
			{
				throw new DTMScanRequestException(this, DtmId, DtmRuntimeFdt3Resources.DTMProxy071);
			}

			try
			{
				// This may take the DTM online before the scan. A failure there is reported as
				// DTMScanRequestException.
				GoOnlineIfDeviceIsOffline();

				var hardwareInfo = Dtm.HardwareInformation;
				var protocolId = GetDefaultProtocolId();

				OnDtmProgressOperationStarted();

				// The result handler travels as the async state and is read back in
				// AsyncHardwareScanFinished.
				_scanOfBusAdrAsyncResult = hardwareInfo.BeginHardwareScan(protocolId, OnHardwareScanProgress, AsyncHardwareScanFinished, scanResultHandler);

				SetDtmBusyState(true);
			}
			catch (Exception ex)
			{
				OnDtmProgressOperationStopped();

				throw new DTMScanRequestException(this, DtmId, DtmRuntimeFdt3Resources.DTMProxy073, ex);
			}
		}

		/// <summary>
		/// Invoked when the DTM reports progress of the hardware scan.
		/// </summary>
		/// <param name="progressInfo">Object that holds the progress information.</param>
		/// <param name="userData">Object that holds user information.</param>
		private void OnHardwareScanProgress(ProgressInfo progressInfo, object userData)
		{
			RaiseDtmProgressEvent(progressInfo.PercentComplete, progressInfo.Message, false);
		}

		/// <summary>
		/// Method to be invoked when the scan of devices is completed.
		/// </summary>
		/// <param name="asyncResult">The async result.</param>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Quality2", "QMG00401:No catch-all dispatcher", Justification = "Catch is required to inform UI that there is a problem with DTM")]
		private void AsyncHardwareScanFinished(IAsyncResult asyncResult)
		{
			ScanResultFdt3 scanResult = null;
			var scanResultHandler = asyncResult.AsyncState as DTMScanResultHandler;

			// This throws when the async state is not a DTMScanResultHandler, because there is
			// then no handler to report the result to.
			if (scanResultHandler == null)
			{
				throw new ArgumentException(DtmRuntimeFdt3Resources.DTMProxy070, DtmRuntimeFdt3Resources.DTMProxy068);
			}

			try
			{
				var deviceScanInfos = new FdtList<DeviceScanInfo>(Dtm.HardwareInformation.EndHardwareScan(asyncResult));
				scanResult = new ScanResultFdt3(deviceScanInfos, ScanResultStates.Valid);
			}
			catch (Exception ex)
			{
				scanResult = new ScanResultFdt3(ex);
			}
			finally
			{
				// The handler is always called, with either the scan result or the exception. It
				// is called before the busy state and the scan handle are cleared.
				scanResultHandler(this, DtmId, scanResult);

				_scanOfBusAdrAsyncResult = null;
				SetDtmBusyState(false);
				OnDtmProgressOperationStopped();
			}
		}

		/// <summary>
		/// Gets the default protocol identifier.
		/// </summary>
		/// <returns>
		/// The protocol identifier (GUID).
		/// </returns>
		private Guid GetDefaultProtocolId()
		{
			var protocols = ActiveProtocols;

			if (protocols != null)
			{
				var busProtocol = protocols.FirstOrDefault();

				if (busProtocol != null)
				{
					return busProtocol.ProtocolId;
				}
			}

			// Guid.Empty is passed to the scan when there is no active protocol.
			return Guid.Empty;
		}

		/// <summary>
		/// Cancels the scan of hardware.
		/// </summary>
		public bool CancelScanHardware()
		{
			if (!SupportsHardwareScan)
			{
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt3Resources.DTMProxy071);
			}

			// Cancelling without a running scan throws instead of returning false.
			if (_scanOfBusAdrAsyncResult == null)
			{
				throw new InvalidOperationException(DtmRuntimeFdt3Resources.DTMProxy072);
			}

			try
			{
				Dtm.HardwareInformation.CancelHardwareScan(_scanOfBusAdrAsyncResult);
			}
			catch (Exception ex)
			{
				throw new DTMException(this, DtmId, DtmRuntimeFdt3Resources.DTMProxy074, ex);
			}

			return true;
		}

		/// <summary>
		/// Called if gui could not be opened.
		/// </summary>
		/// <param name="dtmUiContainer">The ui container which could not be opened.</param>
		public void OnGuiOpenFailed(IDtmUiContainerFdt3 dtmUiContainer)
		{
			RemoveUiContainer(dtmUiContainer);
		}

		#endregion

		#region Event overrides

		/// <summary>
		/// Updates the container state and the wait handles when the DTM state changes.
		/// </summary>
		/// <param name="newState">The new state which is entered.</param>
		/// <param name="newOnlineState">The new online state.</param>
		protected override void OnStateChanged(Fdt3DtmState newState, OnlineState newOnlineState)
		{
			// The base class is updated first, so Fdt3DtmState already holds the new state when
			// the wait handles below release their waiters. Each case sets the container state and
			// four gates. _createdState opens from AwaitTransaction onward. _configureState opens
			// from Running onward, and also in Destroying and Released so configuration waiters do
			// not hang during shutdown. _validState closes only in HandleNotifications.
			// _initializedState closes only in Destroying, so WaitForStateChange blocks until the
			// destroy sequence moves on.
			base.OnStateChanged(newState, newOnlineState);

			switch (newState)
			{
				case Fdt3DtmState.Initial:
					_dtmState = DtmState.Initial;
					_initializedState.Set();
					_configureState.Reset();
					_validState.Set();
					_createdState.Reset();
					break;

				case Fdt3DtmState.Created:
					_dtmState = DtmState.ValidState;
					_initializedState.Set();
					_configureState.Reset();
					_validState.Set();
					_createdState.Reset();
					break;

				case Fdt3DtmState.Initialized:
					_dtmState = DtmState.ValidState;
					_initializedState.Set();
					_configureState.Reset();
					_validState.Set();
					_createdState.Reset();
					break;

				// This is the first state that opens _createdState, so WaitForStarted(true)
				// returns once the DTM waits for its transaction, without waiting for Running.
				case Fdt3DtmState.AwaitTransaction:
					_dtmState = DtmState.ValidState;
					_initializedState.Set();
					_configureState.Reset();
					_validState.Set();
					_createdState.Set();
					break;

				case Fdt3DtmState.Running:
					_dtmState = DtmState.Running;
					_initializedState.Set();
					_configureState.Set();
					_validState.Set();
					_createdState.Set();
					break;

				case Fdt3DtmState.CommunicationAllowed:
					_dtmState = DtmState.CommunicationSet;
					_initializedState.Set();
					_configureState.Set();
					_validState.Set();
					_createdState.Set();
					break;

				// This is the only state that resets _validState. WaitForContainerToGoIdle
				// therefore blocks while notifications are being handled and times out after
				// _dtmContainerCreationTimeOut milliseconds.
				case Fdt3DtmState.HandleNotifications:
					_dtmState = DtmState.HandlingNotifications;
					_initializedState.Set();
					_configureState.Set();
					_validState.Reset();
					_createdState.Set();
					break;

				// This is the only state that resets _initializedState, so WaitForReleased and
				// ReleaseContainerAtEnd wait here until Released or Destroyed opens it again.
				case Fdt3DtmState.Destroying:
					_dtmState = DtmState.Destroying;
					_initializedState.Reset();
					_configureState.Set();
					_validState.Set();
					_createdState.Reset();
					break;

				case Fdt3DtmState.Released:
					_dtmState = DtmState.Released;
					_initializedState.Set();
					_configureState.Set();
					_validState.Set();
					_createdState.Reset();
					break;

				case Fdt3DtmState.Destroyed:
					_dtmState = DtmState.Released;
					_initializedState.Set();
					_configureState.Set();
					_validState.Set();
					_createdState.Reset();
					break;
			}
		}

		/// <summary>
		/// Handles the DTM network data address info changed.
		/// </summary>
		/// <param name="childDtmSystemTag">The system tag of the child DTM.</param>
		/// <param name="protocolId">A unique identifier for the communication protocol of the node.</param>
		/// <param name="identifiers">Cluster containing multiple id and dataReference elements.</param>
		protected override void OnNetworkDataAddressInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> identifiers)
		{
			var logMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.INetworkDataGetAddressInfoCall, protocolId);
			LogEvent(LogEventTypeEnum.Information, logMessage);

			// Update Event (AddressInfo -> PreliminaryValue -> DtmValue!)
			var addressInfo = Dtm.NetworkData.GetAddressInfo(protocolId);

			// Update bus address parameter value in the DTM's DTM data object
			DtmDataFdt3.SetFdt3BusAddress(protocolId, addressInfo);

			// This only queues the event. The dispatcher later calls back into OnChildDtmEvent.
			_childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments(ChildDtmEventTypes.AddressInfoChanged, childDtmSystemTag, identifiers.ToStringArray(), protocolId));
			_dtmContainerEvents.OnDtmChanged(this, DtmId);
			_dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the DTM network data information changed.
		/// </summary>
		/// <param name="childDtmSystemTag">The system tag of the child DTM.</param>
		/// <param name="protocolId">A unique identifier for the communication protocol of the node.</param>
		/// <param name="identifiers">Cluster containing multiple id and dataReference elements.</param>
		protected override void OnNetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> identifiers)
		{
			_childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments(ChildDtmEventTypes.NetworkDataInfoChanged, childDtmSystemTag, identifiers.ToStringArray(), protocolId));
			_dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the device data info changed event.
		/// </summary>
		/// <param name="childDtmSystemTag">The system tag of the child DTM.</param>
		/// <param name="identifiers">Cluster containing multiple id and dataReference elements.</param>
		protected override void OnDeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> identifiers)
		{
			_childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments(ChildDtmEventTypes.DeviceDataInfoChanged, childDtmSystemTag, identifiers.ToStringArray()));
			_dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the instance data value changed event.
		/// </summary>
		/// <param name="childDtmSystemTag">The system tag of the child DTM.</param>
		/// <param name="identifiers">Cluster containing multiple id and dataReference elements.</param>
		protected override void OnInstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> identifiers)
		{
			_childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments(ChildDtmEventTypes.InstanceDataValueChanged, childDtmSystemTag, identifiers.ToStringArray()));
			_dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the instance data info changed event.
		/// </summary>
		/// <param name="childDtmSystemTag">The system tag of the child DTM.</param>
		/// <param name="identifiers">Cluster containing multiple id and dataReference elements.</param>
		protected override void OnInstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> identifiers)
		{
			_childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments(ChildDtmEventTypes.InstanceDataInfoChanged, childDtmSystemTag, identifiers.ToStringArray()));
			_dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the process data changed event.
		/// </summary>
		/// <param name="childDtmSystemTag">The system tag of the child DTM.</param>
		/// <param name="protocolId">A unique identifier for the communication protocol of the node.</param>
		/// <param name="identifiers">Cluster containing multiple id and dataReference elements.</param>
		protected override void OnProcessDataChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> identifiers)
		{
			_childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments(ChildDtmEventTypes.ProcessDataChanged, childDtmSystemTag, identifiers.ToStringArray(), protocolId));
			_dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the functions changed event.
		/// </summary>
		/// <param name="dtmSystemTag">The system tag of the DTM.</param>
		/// <param name="functions">The new functions info instance of the Dtm.</param>
		protected override void OnFunctionsChanged(Guid dtmSystemTag, Fdt.Dtm.Functions.FunctionInfo functions)
		{
			_functionsBuffer = functions;
			_dtmContainerEvents.OnDtmFunctionChanged(this, DtmId);
		}

		/// <summary>
		/// Handles the channels changed event.
		/// </summary>
		/// <param name="dtmSystemTag">The system tag of the DTM.</param>
		/// <param name="channels">The new communication channel info instance of the Dtm.</param>
		protected override void OnChannelsChanged(Guid dtmSystemTag, Fdt.Dtm.Channels.CommunicationChannelInfo channels)
		{
			// Both channel caches are cleared under the same lock that readers use, so the next
			// access asks the DTM again.
			lock (_channelInfoSyncObj)
			{
				_commChannelInfoBuffer = null;
				_communicationChannels = null;
			}
		}

		#endregion

		#region Private methods

		/// <summary>
		/// Registers for DTM data events.
		/// </summary>
		/// <param name="dtmData">The DTM container.</param>
		protected override void RegisterForDtmDataEvents(IDtmData dtmData)
		{
		}

		/// <summary>
		/// Detatch for the DTM data events.
		/// </summary>
		protected override void UnregisterFromDtmDataEvents()
		{
		}

		/// <summary>
		/// Sets the DTM tag.
		/// </summary>
		/// <param name="dtmTag">The DTM tag.</param>
		/// <param name="updateGui">if set to <c>true</c> the DTM tag is updated in the corresponding GUI otherwise update GUI is suppressed.</param>
		protected void SetDtmTag(string dtmTag, bool updateGui)
		{
			// The tag is stored before any GUI update, so SetSystemGuiLabel below reads the new
			// value.
			DtmData.XmlParameterTag = dtmTag;

			if (!updateGui)
			{
				return;
			}

			try
			{
				SetSystemGuiLabel();
				DtmData.TriggerDataChangedEvent(TransactionRequestId.DTMTag, dtmTag);
			}
			catch (DTMException)
			{
				throw;
			}
			catch (Exception ex)
			{
				var logMsg = DtmContainerResources.DTMContainerBase055 + DtmContainerResources.BlankString + ex.Message;
				LogEvent(LogEventTypeEnum.Warning, logMsg);
			}
			finally
			{
				RaiseDtmDataChangedEvent();
			}
		}

		/// <summary>
		/// Raises the DtmDataChanged Event of DTMContainer.
		/// </summary>
		protected void RaiseDtmDataChangedEvent()
		{
			_dtmContainerEvents.OnDtmChanged(this, DtmId);
		}

		/// <summary>
		/// Gets the executable report item.
		/// </summary>
		/// <param name="reportItems">The available report items.</param>
		/// <param name="reportId">The report id.</param>
		/// <returns>
		/// The matching report item; otherwise null.
		/// </returns>
		private static ExecutableReport GetExecutableReportItem(IEnumerable<ReportItem> reportItems, int reportId)
		{
			// This is a depth-first search through nested report groups, and the first match wins.
			// An unknown ReportItem type throws NotImplementedException instead of being skipped.
			foreach (var item in reportItems)
			{
				if (item is ExecutableReport)
				{
					var report = item as ExecutableReport;

					if (report.ReportId != reportId)
					{
						continue;
					}

					return report;
				}

				if (item is ReportGroup)
				{
					var report = GetExecutableReportItem((item as ReportGroup).ReportItems, reportId);

					if (report == null)
					{
						continue;
					}

					return report;
				}

				throw new NotImplementedException("Missing implementation for new FDT3.0 ReportItem derived type.");
			}

			return null;
		}

		/// <summary>
		/// Gets the container channel objects by iterating through the channels found on the DTM.
		/// </summary>
		/// <param name="channels">The channels found on the DTM.</param>
		/// <param name="returnValue">The container channel objects.</param>
		/// <param name="communicationChannels">The communication channel dictionary.</param>
		private void GetCommunicationChannels(IEnumerable<ChannelItem> channels, ICollection<CommChannelInfo> returnValue,
		                                        IDictionary<string, ICommunicationChannel> communicationChannels)
		{
			if (channels == null)
			{
				return;
			}

			foreach (var item in channels)
			{
				var commChannelItem = item as CommunicationChannelItem;

				if (commChannelItem != null)
				{
					ICommunicationChannel comCh;
					var id = commChannelItem.Id;

					if (communicationChannels.TryGetValue(id, out comCh))
					{
						returnValue.Add(new CommChannelInfo(commChannelItem.Id, comCh.SupportedProtocols.ToBusProtocolCollection()));
					}
					else
					{
						LogEvent(LogEventTypeEnum.Warning, DtmRuntimeFdt3Resources.CCommunicationChannelItemNotFoundInCommunicationChannels, id);
					}

					continue;
				}

				var channel = item as ModuleChannelGroup;

				if (channel != null)
				{
					// Module channel groups are searched recursively, while other item types are
					// ignored.
					GetCommunicationChannels(channel.ChannelItems, returnValue, communicationChannels);
				}
			}
		}

		private void CheckTypeInfoRef()
		{
			// A missing DtmRef means the DTM is not resolved. The catalog is searched by type
			// info, and if no match is found the data is left unchanged.
			var typeInfo = (ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo;

			if (typeInfo.DtmRef != null)
			{
				// DTM is known / installed
				return;
			}

			// search for the DTM in the catalog
			var correspondingTypeInfo = IocContainer.Resolve<IDtmRuntimeFactoryProjectScopeFdt3>(true).GetTypeInfoProviderFromCatalog(typeInfo.Fdt3TypeInfo);

			if (correspondingTypeInfo != null)
			{
				DtmData.RefreshTypeInfoFromDtmCatalog(correspondingTypeInfo);
			}
		}

		/// <summary>
		/// Releases the container at end.
		/// </summary>
		/// <returns>True if the container was released, otherwise false.</returns>
		private bool ReleaseContainerAtEnd(bool asyncExec)
		{
			// the operation fails while communication is allowed
			if (Fdt3DtmState == Fdt3DtmState.CommunicationAllowed || Fdt3DtmState == Fdt3DtmState.HandleNotifications)
			{
				throw new DTMException(this, DtmId, DtmRuntimeFdt3Resources.DtmExceptionDtmStillInStateCommunictaionSet);
			}

			// The parent may veto the release, and the container then stays valid.
			if (!_lifeTimeCallback.OnContainerReleasing(this))
			{
				return false;
			}

			// An active container is reported back as not released and stays running.
			if (IsActive)
			{
				_lifeTimeCallback.OnContainerReleased(this, false);
				return false;
			}

			try
			{
				// The order matters: wait until idle, then until configured, then trigger
				// releasing, then wait on _initializedState until Released is reached. On any
				// failure the parent is told that the release did not happen, and the exception is
				// rethrown.
				WaitForContainerToGoIdle();
				WaitForState(false);
				StateXxxToReleasing();
				WaitForStateChange();

				return true;
			}
			catch (Exception)
			{
				_lifeTimeCallback.OnContainerReleased(this, false);
				throw;
			}
		}

		/// <summary>
		/// Gets the communication channels from the DTM.
		/// </summary>
		/// <returns>
		/// The communication channel infos or an empty list.
		/// </returns>
		private IReadOnlyCollection<CommChannelInfo> GetCommChannelInfosFromDtm()
		{
			LogEvent(LogEventTypeEnum.Verbose, DtmRuntimeFdt3Resources.DTMProxy042);

			var returnValue = new List<CommChannelInfo>();

			try
			{
				var channels = Dtm.Channels;

				if (channels != null)
				{
					LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IChannelsChannelInfosCall);
					var channelInfo = channels.CommunicationChannelInfos;

					if (channelInfo != null)
					{
						var channelItems = channelInfo.ChannelItems;

						// An empty or missing item list yields an empty result, not null.
						if ((channelItems != null) && channelItems.Count > 0)
						{
							// The channels are nested. Only ids present in the channel dictionary
							// become CommChannelInfo entries, and missing ids are logged and
							// skipped.
							GetCommunicationChannels(channelItems, returnValue, Utility.GetDictionary<string, ICommunicationChannel>(channels.CommunicationChannels));
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw new DTMException(this, DtmId, DtmRuntimeFdt3Resources.DtmExceptionGetCommChannelInfosFromDtmFailed, ex);
			}

			return returnValue;
		}

		/// <summary>
		/// Gets the communication channels from the DTM.
		/// </summary>
		/// <returns>
		/// The communication channels or null.
		/// </returns>
		private Dictionary<string, ICommunicationChannel> GetCommunicationChannelsFromDtm()
		{
			LogEvent(LogEventTypeEnum.Verbose, DtmRuntimeFdt3Resources.DTMProxy042);

			IChannels channels = Dtm.Channels;

			if (channels == null)
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IChannelsNotImplemented);
				return null;
			}

			IEnumerable<KeyValuePair<string, ICommunicationChannel>> channelDictionary = channels.CommunicationChannels;

			if (channelDictionary == null)
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.CommunicationChannelsNotAvailable);
				return null;
			}

			Dictionary<string, ICommunicationChannel> returnvalue = new Dictionary<string, ICommunicationChannel>();

			foreach (KeyValuePair<string, ICommunicationChannel> keyValPair in channelDictionary)
			{
				// Dictionary.Add throws on a duplicate channel id reported by the DTM.
				returnvalue.Add(keyValPair.Key, keyValPair.Value);
			}

			return returnvalue;
		}

		/// <summary>
		/// Creates a collection of communication channel proxies.
		/// </summary>
		private ICommChannelProxyList CreateCommChannelProxy()
		{
			var channelProxyFdt3List = new CommChannelProxyCollection();

			foreach (var item in CommChannelInfos)
			{
				channelProxyFdt3List.Add(item.Id, new CommChannelProxyFdt3(this, item));
			}

			var logMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels, channelProxyFdt3List.Count());
			LogEvent(LogEventTypeEnum.Verbose, logMessage);

			return channelProxyFdt3List;
		}

		/// <summary>
		/// Get the function info.
		/// </summary>
		/// <param name="useBuffer">True if the function should check the function info buffer first.</param>
		/// <returns>
		/// Returns the function info.
		/// </returns>
		private FunctionInfo GetFunctionInfoFromDtm(bool useBuffer)
		{
			// The functions buffer is also replaced by OnFunctionsChanged, so a buffered value
			// follows change notifications from the DTM.
			if (useBuffer && _functionsBuffer != null)
			{
				return _functionsBuffer;
			}

			IFunction iFunction = Dtm.Functions;

			if (iFunction == null)
			{
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt3Resources.IFunctionNotSupported);
			}

			LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.GetIFunctionFunctionInfoInformation);
			_functionsBuffer = iFunction.FunctionInfo;

			return _functionsBuffer;
		}

		/// <summary>
		/// Checks whether the device is online; if the device is offline, then DTM will be set online.
		/// </summary>
		private void GoOnlineIfDeviceIsOffline()
		{
			if (!IsOnline)
			{
				GoOnline(ConnectMode.Online, DeviceTypeCheckMode.Compatible, string.Empty);
			}
		}

		/// <summary>
		/// Get the report info.
		/// </summary>
		/// <returns>The possible reports or null in case it is not supported.</returns>
		private ReportInfo GetReportInfoFromDtm()
		{
			IReporting reporting;

			// Only real exceptions are caught. When the interface is not implemented, the response of the Dtm is null.
			// Therefore there is no need to catch the FdtInterfaceNotImplementedException explicitly
			try
			{
				reporting = Dtm.Reporting;
			}
			catch (Exception exc)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IDtmReportingExceptionMessage, exc.GetType().Name, exc.Message);
				LogEvent(LogEventTypeEnum.Error, message);
				reporting = null;
			}

			// This throws when the DTM offers no reporting interface, even if an earlier buffer
			// exists.
			if (reporting == null)
			{
				throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt3Resources.IReportingNotSupported);
			}

			if (_reportBuffer != null)
			{
				return _reportBuffer;
			}

			// If reading the reports fails, the error is logged and the buffer stays null. In that
			// case the method returns null and GetReport rejects every id.
			try
			{
				LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IReportingAvailableReportsCall);
				_reportBuffer = reporting.Reports;
			}
			catch (Exception exc)
			{
				var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.IReportingAvailableReportsExceptionMessage, exc.GetType().Name, exc.Message);
				LogEvent(LogEventTypeEnum.Error, message);
			}

			return _reportBuffer;
		}

		/// <summary>
		/// Returns the supported online transfer type from the DTM.
		/// </summary>
		/// <returns>The supported online transfer type or None in case an error has occured.</returns>
		private SupportedTransfer GetSupportedOnlineTransferFromDtm()
		{
			// This reports None unless the DTM is in CommunicationSet, so the transfer checks are
			// only meaningful after going online. For that reason the transfers call
			// GoOnlineIfDeviceIsOffline first.
			if (_dtmState != DtmState.CommunicationSet)
			{
				return SupportedTransfer.None;
			}

			try
			{
				IOnlineOperation iOnlineOperation = Dtm.OnlineOperations;

				// IOnlineOperation is marked as optional, for more info check the FDT specification
				return iOnlineOperation != null ? iOnlineOperation.SupportedTransfers : SupportedTransfer.None;
			}
			catch
			{
				return SupportedTransfer.None;
			}
		}

		/// <summary>
		/// Executes the UI function.
		/// </summary>
		/// <param name="function">The function.</param>
		/// <param name="asyncExec">The execution mode passed to the UI container.</param>
		/// <param name="createWithOpenWindow">If true, the UI is initialized and executed directly.</param>
		/// <returns>Returns the id of the UI instance.</returns>
		private Guid ExecuteUiFunction(UiFunction function, bool? asyncExec, bool createWithOpenWindow)
		{
			// maybe there are already existing UIs
			if (!IsFunctionEnabled(function.FunctionId))
			{
				// so lets check if a UI can be activated
				IDtmUiContainerFdt3 container = _uiContainerFdt3List.FirstOrDefault(dtmUi => dtmUi.Function.FunctionId == function.FunctionId);

				if (container != null)
				{
					container.RequestFocus();
					return container.InvokeId;
				}
			}

			var args = GetUiFunctionArgs(function);
			IDtmUiContainerFdt3 dtmUi = CreateDtmUiFdt3(args);

			try
			{
				// Initialization runs on the calling thread for the synchronous-window and
				// asynchronous paths. The remaining case initializes on the UI container's own
				// thread.
				if (createWithOpenWindow || asyncExec == true)
				{
					dtmUi.Initialize();
					dtmUi.Execute(asyncExec);
				}
				else
				{
					// container in this case in own thread => never claim a gui access
					dtmUi.AsyncInitializeAndExecute(asyncExec);
				}
			}
			catch (Exception)
			{
				// A UI that failed to start is removed from the list and disposed, so HasOpenGui
				// and CanBeDisposed do not count it.
				RemoveUiContainer(dtmUi);
				dtmUi.Dispose();
				throw;
			}

			return dtmUi.InvokeId;
		}

		/// <summary>
		/// Invokes the DTM function execution task.
		/// </summary>
		/// <param name="execFunction">The executable function.</param>
		/// <param name="functionId">The function id.</param>
		/// <param name="args">The function arguments.</param>
		private void InvokeExecuteFunctionJob(ICommandFunction execFunction, int functionId, FdtList<FunctionArgument> args)
		{
			ExecuteFunctionJobFdt3 executeFunctionTask = new ExecuteFunctionJobFdt3(execFunction, functionId, args, this);
			// The busy state is set before execution starts and is cleared in
			// FinishedFunctionExecution.
			SetDtmBusyState(true);

			executeFunctionTask.BeginExecute(FinishedFunctionExecution);
		}

		/// <summary>
		/// Handles the report generation finished event.
		/// </summary>
		/// <param name="asyncResult">Object that holds state information for this asynchronous operation.</param>
		private void FinishedReportGeneration(IAsyncResult asyncResult)
		{
			OnDtmProgressOperationStopped();
		}

		/// <summary>
		/// Handles a function execution finished event.
		/// </summary>
		/// <param name="functionId">The function id.</param>
		/// <param name="success">if set to <c>true</c> the execution of the function is completed successfully; otherwise it has failed.</param>
		/// <param name="functionResult">The function result.</param>
		private void FinishedFunctionExecution(int functionId, bool success, FunctionResult functionResult)
		{
			SetDtmBusyState(false);
			_dtmContainerEvents.OnDtmFunctionFinished(this, GuidConverter.GuidToString(SystemTag), functionId.ToString(CultureInfo.InvariantCulture), success, functionResult);
		}

		/// <summary>
		/// Add and initialize the Container.
		/// </summary>
		/// <param name="args">The args.</param>
		/// <returns>The created DTM UI.</returns>
		private IDtmUiContainerFdt3 CreateDtmUiFdt3(UiFunctionArgs args)
		{
			var wrapAppUiContainer = new DtmUiContainerFdt3Web(this, this, Environment.EnvironmentGui, args);

			// The opening notification and the list insert happen together under _syncObj, so
			// CloseAllGuis and TryGetUiContainer never see one without the other.
			lock (_syncObj)
			{
				OnDtmUiOpening(GuidConverter.GuidToString(wrapAppUiContainer.InvokeId));

				_uiContainerFdt3List.Add(wrapAppUiContainer);
			}

			return wrapAppUiContainer;
		}

		/// <summary>
		/// Gets the funtion and ui manifest info for the give ui function.
		/// </summary>
		/// <param name="uiFunction">The ui function.</param>
		private UiFunctionArgs GetUiFunctionArgs(UiFunction uiFunction)
		{
			var funcId = uiFunction.FunctionId;
			var dtmTypeInfo = (ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo;

			// Only web UI manifests are searched, and the first manifest that lists the function
			// id wins. If no manifest lists it, DTMFunctionNotSupportedException is thrown.
			if (dtmTypeInfo.DtmWebUiManifests != null)
			{
				foreach (var dtmWebUiManifest in dtmTypeInfo.DtmWebUiManifests)
				{
					var webUiFunctionInfo = dtmWebUiManifest.WebUiFunctionInfos.FirstOrDefault(x => x.FunctionId == funcId);

					if (webUiFunctionInfo != null)
					{
						return new UiFunctionArgs(uiFunction, webUiFunctionInfo, dtmWebUiManifest);
					}
				}
			}

			var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionUiManifestNotFoundForSpecifiedUiFunction, uiFunction.FunctionId);
			throw new DTMFunctionNotSupportedException(this, DtmId, message);
		}

		/// <summary>
		/// Waits for the container to go idle.
		/// </summary>
		private void WaitForContainerToGoIdle()
		{
			if (!_validState.WaitOne(_dtmContainerCreationTimeOut))
			{
				throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine071);
			}
		}

		/// <summary>
		/// Waits until the state is reached.
		/// </summary>
		/// <param name="awaitTransaction">Wait only if the DTM is running otherwise wait if the DTM awaits the transaction.</param>
		private DtmState WaitForState(bool awaitTransaction)
		{
			// _createdState is used for the awaiting-transaction case and _configureState for the
			// running case. The returned value is the container state read after the wait.
			WaitForEvent(awaitTransaction ? _createdState : _configureState);
			return _dtmState;
		}

		/// <summary>
		/// Waits for state the var of dtm state.
		/// </summary>
		/// <returns>
		/// The var of dtm state.
		/// </returns>
		private DtmState WaitForStateChange()
		{
			WaitForEvent(_initializedState);
			return _dtmState;
		}

		/// <summary>
		/// Waits for the given wait handle while keeping the UI responsive if required.
		/// </summary>
		/// <param name="waitHandle">The wait handle.</param>
		private void WaitForEvent(WaitHandle waitHandle)
		{
			bool accessRequired = false;
			var synContext = IocContainer.Resolve<ISynchronizationContext>(false);

			if (synContext != null)
			{
				accessRequired = synContext.HasAccess;
			}

			// On a thread with UI access, a blocking wait would stop the message pump. Instead,
			// messages are pumped between short waits, and user input is filtered out so the user
			// cannot start new actions meanwhile.
			if (accessRequired)
			{
				WpfWindowMessageHook messageHook = null;
				MessageLoopMessageFilter messageFilter = null;

				if (Application.MessageLoop)
				{
					messageFilter = new MessageLoopMessageFilter();
					Application.AddMessageFilter(messageFilter);
				}

				if (Utility.IsWpfApplication)
				{
					messageHook = CreateMessageHookOnWpfDispatcher();
				}

				// The first wait is 200 ms and each later one is 100 ms. A handle that is already
				// set returns at once, without pumping.
				bool finish = waitHandle.WaitOne(200, false);

				while (!finish)
				{
					Utility.HandleWindowsMessages();
					finish = waitHandle.WaitOne(100, false);
				}

				// The filter and the hook are removed only after the handle is set, so keyboard
				// and mouse input stays blocked for the whole wait.
				if (messageFilter != null)
				{
					Application.RemoveMessageFilter(messageFilter);
				}

				if (messageHook != null)
				{
					messageHook.UsingFilter = false;
				}
			}
			else
			{
				waitHandle.WaitOne();
			}
		}

		// (The WPF part of WaitForEvent in a method of its own, so that WaitForEvent can be compiled where WPF
		// is missing (Mono); the lines are WaitForEvent's)
		private WpfWindowMessageHook CreateMessageHookOnWpfDispatcher()
		{
			Dispatcher dispatcher = WpfApplication.Current.Dispatcher;

			// The hook is created on the WPF dispatcher thread because it attaches to the
			// main window.
			if (dispatcher.CheckAccess() == false)
			{
				return dispatcher.Invoke(CreateMessageHook);
			}
			else
			{
				return CreateMessageHook();
			}
		}

		/// <summary>
		/// Determines whether all running callback jobs of this DTM have finished.
		/// </summary>
		/// <returns>
		/// True if there is no running callback job within the configured timeout; otherwise false.
		/// </returns>
		private bool IsFreeJobFinished()
		{
			// This polls until no callback job is running, or until the timeout runs out. With the
			// default of 5000 ms and 50 ms steps, that is at most 100 checks. If the timeout
			// setting is zero or less, the check still runs once.
			DynamicWaitEvent iterationDelayEvent = new DynamicWaitEvent(true, false);
			int endTime = Settings.GetSetting(DtmFdt3ContainerSettings.DtmContainerWaitRunningCallbackTimeout, 5000);
			const int iterationTime = 50;
			bool freeJobFinished = false;

			do
			{
				if (!_childDtmEventDispatcher.HasRunningCallbackJob(SystemTag))
				{
					freeJobFinished = true;
					break;
				}

				iterationDelayEvent.Wait(iterationTime);
				endTime -= iterationTime;
			}
			while (endTime > 0);

			return freeJobFinished;
		}

		/// <summary>
		/// Creates the message hook.
		/// </summary>
		/// <returns>
		/// The message hook.
		/// </returns>
		private static WpfWindowMessageHook CreateMessageHook()
		{
			WpfWindowMessageHook retVal = null;

			// This returns null when there is no main window, and WaitForEvent then skips the hook
			// cleanup.
			if (WpfApplication.Current.MainWindow != null)
			{
				retVal = new WpfWindowMessageHook(WpfApplication.Current.MainWindow) { UsingFilter = true };
			}

			return retVal;
		}

		/// <summary>
		/// Checks whether the DTM data holds no instance data.
		/// </summary>
		/// <param name="dtmData">The data of the DTM.</param>
		/// <returns>True if no instance data exists, otherwise false.</returns>
		private bool CheckDeviceTypeInfoRefExists(IDtmData dtmData)
		{
			// This returns true when the data, its persistent data or its instance data is missing
			// or empty, so that parameters get created.
			return dtmData == null || dtmData.PersistentData == null || dtmData.PersistentData.InstanceData == null || !dtmData.PersistentData.InstanceData.Any();
		}

		#endregion
	}
}
