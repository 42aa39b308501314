/*
 * Hosts one web-based user interface function of a device type manager (DTM) in an environment
 * dialog or window, and carries it through a small lifecycle state machine. Execute first locates
 * the start page and package file with WebUiPackageManager. It then opens the window on the
 * synchronization context, adds the web UI, and starts its asynchronous init with a
 * DtmWebUiMessaging bridge and a DtmWebTrace logger. The web UI answers through InitCallback and
 * CloseCallback, which set the two events that the close job from BeginCloseRequest waits on.
 * EndCloseRequest then closes the window, notifies the container and UiClosed subscribers, and
 * disposes. DtmWebUiMessaging forwards JSON requests to the DTM, keeps pending ones by id so they
 * can be cancelled, and pushes DTM events to the web UI between Init and Terminate.
 */
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using Fdt.Fits;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Fdt3.Frame;
using MelmeNix.DtmRuntime.Fdt3.Project.Actions;
using MelmeNix.DtmRuntime.Ui;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;
using MelmeNix.Runtime.Utilities.Fdt3.Ui;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using IDtmUiMessaging = Fdt.Dtm.IDtmUiMessaging;
using static t;
namespace MelmeNix.DtmRuntime.Fdt3.Project.Ui
{
    /// <summary>
    /// Owns a single invocation of a web UI function, identified by InvokeId, from Initialize and
    /// Execute through the close handshake to the UiClosed event.
    /// </summary>
    internal class DtmUiContainerFdt3Web :
        DtmContainerFdt3WorkerBase,
        IDisposable,
        IDtmUiContainerFdt3,
        IEnvironmentWindowCallbackFdt3,
        IEnvironmentWindowCallback,
        IDtmWebUiFunctionCallback
    {
        private readonly IDtmContainerFdt3 _container;
        private readonly IEnvironmentGui _environmentGui;
        private readonly UiFunctionArgs _args;
        /// <summary>
        /// Set by CloseCallback; the close job waits on it, bounded by the close timeout, before
        /// returning _closeCallbackResultXml.
        /// </summary>
        private readonly ManualResetEvent _webUiCloseCallbackReceived;
        /// <summary>
        /// Set by InitCallback whatever the init result, so the close job holds CloseAsync back
        /// until init has been reported or its wait times out.
        /// </summary>
        private readonly ManualResetEvent _initEventReceived;
        private readonly StateMachine<DtmUiState> _internalState;
        private readonly ISynchronizationContext _synchronizationContext;
        /// <summary>
        /// Either the modal dialog or the window opened in LoadWebUiCore; CloseUiHost clears it
        /// again.
        /// </summary>
        private IEnvironmentWindow _environmentWindow;
        /// <summary>
        /// Null until LoadWebUiCore adds the web UI; while it is null the close job returns a null
        /// result XML.
        /// </summary>
        private IDtmWebUiHost _webUiHost;
        private WebUiPackageManager _webUiPackageManager;
        /// <summary>
        /// Written by CloseCallback before it sets _webUiCloseCallbackReceived, and read by the
        /// close job only after waiting on that event.
        /// </summary>
        private string _closeCallbackResultXml;
        private DtmWebUiMessaging _messaging;
        /// <summary>
        /// Fixed once in the constructor; sent to the web UI in "D" format and passed to UiClosed
        /// handlers.
        /// </summary>
        private Guid _invokeId;
        public DtmUiContainerFdt3Web(IBaseAspects baseAspects, IDtmContainerFdt3 dtmContainer, IEnvironmentGui environmentGui, UiFunctionArgs args)
            : base(baseAspects, dtmContainer)
        {
            this._container = dtmContainer;
            this._environmentGui = environmentGui;
            this._args = args;
            // Both events start unsignaled, so waits in the close job block until the matching
            // callback fires or the timeout elapses.
            this._webUiCloseCallbackReceived = new ManualResetEvent(false);
            this._initEventReceived = new ManualResetEvent(false);
            this.SetInvokeId(Guid.NewGuid());
            this._internalState = InitStateMachine();
            this._synchronizationContext = base.IocContainer.Resolve<ISynchronizationContext>(true);
        }

        /// <summary>
        /// Lifecycle states of one invocation; the legal moves are exactly the pairs added in
        /// InitStateMachine.
        /// </summary>
        private enum DtmUiState
        {
            None,
            Initialized,
            Executed,
            PresentationActive,
            CloseRequested,
            Closed
        }

        /// <summary>
        /// Normal path is None, Initialized, Executed, PresentationActive, CloseRequested, Closed.
        /// Executed may go back to Initialized and CloseRequested back to PresentationActive; no
        /// pair starts at Closed.
        /// </summary>
        private static StateMachine<DtmUiState> InitStateMachine()
        {
            var newMachine = new StateMachine<DtmUiState>(DtmUiState.None);
            newMachine.Add(DtmUiState.None, DtmUiState.Initialized);
            newMachine.Add(DtmUiState.Initialized, DtmUiState.Executed);
            newMachine.Add(DtmUiState.Executed, DtmUiState.Initialized);
            newMachine.Add(DtmUiState.Executed, DtmUiState.PresentationActive);
            newMachine.Add(DtmUiState.PresentationActive, DtmUiState.CloseRequested);
            newMachine.Add(DtmUiState.CloseRequested, DtmUiState.PresentationActive);
            newMachine.Add(DtmUiState.CloseRequested, DtmUiState.Closed);
            return newMachine;
        }

        /// <summary>
        /// Raised by OnUiHostClosed with InvokeId and the function result, after the container has
        /// been told.
        /// </summary>
        public event Action<Guid, FunctionResult> UiClosed;
        public Guid InvokeId => _invokeId;
        private void SetInvokeId(Guid invokeId)
        {
            this._invokeId = invokeId;
        }
        public UiFunction Function => this._args.UiFunction;
        public int FunctionId => this._args.UiFunction.FunctionId;
        public void Initialize()
        {
            this._internalState.Transient(DtmUiState.Initialized);
        }
        /// <summary>
        /// Returns at once; Initialize and Execute run on a thread-pool thread, and any exception
        /// is reported to the container as a failed GUI open.
        /// </summary>
        public void AsyncInitializeAndExecute(bool? hasProgressIndicator)
        {
            ThreadPool.QueueUserWorkItem(_ =>
            {
                try
                {
                    this.Initialize();
                    this.Execute(hasProgressIndicator);
                }
                catch (Exception)
                {
                    // Failures cannot reach the caller, so, as in SynchronizePost, they are
                    // reported to the container and not rethrown on the thread-pool thread.
                    this._container.OnGuiOpenFailed(this);
                }
            }
            );
        }
        /// <summary>
        /// The package is located before loading because LoadWebUiCore reads WebUiPackagePath and
        /// StartPage. LocateDtmWebUi only logs what it cannot find, so both may still be null here.
        /// </summary>
        public void Execute(bool? hasProgressIndicator)
        {
            this._internalState.Transient(DtmUiState.Executed);
            this._webUiPackageManager = new WebUiPackageManager(this, this._container, this._args);
            this._webUiPackageManager.LocateDtmWebUi();
            // Only an explicit true takes the modal dialog path, which blocks until the posted
            // work has run. False and null post the window path and return without waiting.
            if (hasProgressIndicator == true)
                LoadWebUiCore();
            else
                LoadWebUiWithDialog();
        }
        /// <summary>
        /// Moves to CloseRequested and starts a WebUiFunctionCloseJob, whose Result EndCloseRequest
        /// reads. The job's delegate waits for init to be reported, asks the web UI to close with a
        /// fresh async id, waits for CloseCallback and returns the result XML. Each wait is bounded
        /// by the configured close timeout and only logs when it expires, so the XML can be null.
        /// </summary>
        public IAsyncResult BeginCloseRequest(bool isConfirmed, ProgressCallback callback, AsyncCallback asyncCallback, object asyncState)
        {
            this._internalState.Transient(DtmUiState.CloseRequested);
            var job = new WebUiFunctionCloseJob(
                () =>
                {
                    // No web UI was ever added, so there is nothing to close.
                    if (this._webUiHost == null)
                    {
                        return null;
                    }
                    // Initialize should have finished before
                    if (!this._initEventReceived.WaitOne(base.Settings.GetDtmCloseUiRequestTimeout()))
                    {
                        this.LogDtmEvent(LogEventTypeEnum.Warning, "AsyncWebUiCloseJob()", "Timeout while preparing wait for close callback.");
                        // just try a close
                    }
                    // Sent even when the init wait timed out.
                    this._webUiHost.DtmWebUiFunction.CloseAsync(this.InvokeId.ToString("D"), GenerateAsyncId());
                    if (!this._webUiCloseCallbackReceived.WaitOne(base.Settings.GetDtmCloseUiRequestTimeout()))
                    {
                        this.LogDtmEvent(LogEventTypeEnum.Warning, "AsyncWebUiCloseJob()", "Timeout while waiting for close callback.");
                    }
                    return this._closeCallbackResultXml;
                },
                isConfirmed,
                asyncCallback,
                asyncState);
            job.StartJob();
            return job;
        }
        /// <summary>
        /// Completes the job. When its result asks for the host to be closed, the window is closed
        /// on the synchronization context, the container and UiClosed subscribers are notified, and
        /// this object is disposed. The result is returned in either case.
        /// </summary>
        public CloseJobResultFdt3 EndCloseRequest(IAsyncResult asyncResult)
        {
            if (asyncResult == null)
            {
                throw new ArgumentNullException(ek(775159178));
            }
            if (!(asyncResult is WebUiFunctionCloseJob job))
            {
                throw new InvalidOperationException(ek(775159217) + asyncResult.GetType().FullName + ek(775159054));
            }
            job.EndJob(true);
            var result = job.Result;
            // the order of OnUiContainerClosed and close event has to be exchanged to ensure right sequence of actions when a connection status change should be triggered inside the close event.
            if (result.CloseHost)
            {
                this._synchronizationContext.Send(this.CloseUiHost);
                this.OnUiHostClosed(result.FunctionResult);
                this.Dispose();
            }
            return result;
        }
        /// <summary>
        /// Needs an open window: _environmentWindow is set only between LoadWebUiCore and
        /// CloseUiHost.
        /// </summary>
        public void RequestFocus()
        {
            this._environmentWindow.RequestFocus();
        }
        public void Dispose()
        {
        }
        /// <summary>
        /// Close asked for by the environment window. The close job is started here and completed
        /// in its async callback, so the window's thread does not wait for the handshake. An
        /// InvalidOperationException from starting the close is ignored, and the request then has
        /// no effect.
        /// </summary>
        void IEnvironmentWindowCallback.CloseRequest(bool isConfirmed)
        {
            try
            {
                this.BeginCloseRequest(isConfirmed, null, endResult =>
                {
                    this.EndCloseRequest(endResult);
                }, null);
            }
            catch (InvalidOperationException _)
            {
                // workaound for async problems
            }
        }
        /// <summary>
        /// Called by the web UI when InitAsync finishes. Only a successful init registers this UI
        /// with the container. The initialized event is raised in both cases, and
        /// _initEventReceived is set last, which releases a close job waiting on it.
        /// </summary>
        void IDtmWebUiFunctionCallback.InitCallback(string id, DtmWebUiInitResult initResult)
        {
            var initEventArgs = new DtmUiFunctionInitializedEventArgs
            {
                DtmSystemTag = this._container.DtmId,
                FunctionId = this._args.UiFunction.FunctionId,
                InvokeId = this.InvokeId
            };
            if (initResult == DtmWebUiInitResult.Ok)
            {
                initEventArgs.IsSucceeded = true;
                this._container.RegisterDtmUi(this);
            }
            else
            {
                initEventArgs.IsSucceeded = false;
            }
            this._container.Events.OnDtmUiFunctionInitialized(this, initEventArgs);
            this._initEventReceived.Set();
        }
        /// <summary>
        /// The XML is stored before the event is set, so the waiting close job reads the value from
        /// this call. Afterwards the UI is unregistered and the state moves to Closed; the close
        /// result argument is not used.
        /// </summary>
        void IDtmWebUiFunctionCallback.CloseCallback(string id, DtmWebUiCloseResult unused, string functionResultXml)
        {
            this._closeCallbackResultXml = functionResultXml;
            this._webUiCloseCallbackReceived.Set();
            this._container.UnregisterDtmUi(this);
            this._internalState.Transient(DtmUiState.Closed);
        }

        /// <summary>
        /// Close asked for by the web UI itself; it runs as an already confirmed close (isConfirmed
        /// true), otherwise the same as the window's CloseRequest.
        /// </summary>
        void IDtmWebUiFunctionCallback.CloseMeRequest(object sender)
        {
            try
            {
                this.BeginCloseRequest(true, null, endResult =>
                {
                    this.EndCloseRequest(endResult);
                }, null);
            }
            catch (InvalidOperationException _)
            {
                // workaound for async problems
            }
        }

        /// <summary>
        /// Uses the DTM's messaging directly when it already implements IDtmUiMessagingJson, and
        /// wraps it in DtmUiMessagingJson otherwise, so the caller always gets the JSON interface.
        /// </summary>
        private IDtmUiMessagingJson GetDtmUiMessagingJson()
        {
            IDtmUiMessaging dtmUiMessaging = this._container.Dtm.DtmUiMessaging;
            if (!(dtmUiMessaging is IDtmUiMessagingJson jsonMessaging))
            {
                jsonMessaging = new DtmUiMessagingJson(dtmUiMessaging);
            }

            return jsonMessaging;
        }

        /// <summary>
        /// Posts the window path to the synchronization context and returns without waiting;
        /// failures there go to OnGuiOpenFailed.
        /// </summary>
        private void LoadWebUiWithDialog()
        {
            this.SynchronizePost(() =>
            {
                this.LoadWebUiCore(false);
            });
        }
        /// <summary>
        /// Runs the dialog path directly when the synchronization context reports access, otherwise
        /// hands it over with SynchronizeSend and blocks until it has run.
        /// </summary>
        private void LoadWebUiCore()
        {
            if (this._synchronizationContext.HasAccess)
            {
                this.LoadWebUiCore(true);
            }
            else
            {
                this.SynchronizeSend(() =>
                {
                    this.LoadWebUiCore(true);
                });
            }
        }

        /// <summary>
        /// With useComponent true a dialog is opened and kept in form so it can be shown modally at
        /// the end; with false a non-modal window is opened. The window must implement
        /// IEnvironmentDtmUiHostFdt3, otherwise an exception is thrown, which the posting helpers
        /// report as a failed GUI open.
        /// </summary>
        private void LoadWebUiCore(bool useComponent)
        {
            IEnvironmentDialog form = null;
            if (useComponent)
            {
                form = this._environmentGui.OpenDialog(this.DtmId, this._args.UiFunction.Label, false, true, this);
                this._environmentWindow = form;
            }
            else
            {
                this._environmentWindow = this._environmentGui.OpenWindow(this.DtmId, this._args.UiFunction.Label, this.FunctionId.ToString(CultureInfo.InvariantCulture), false, false, false, true, this);
            }

            var environmentWebUiHost = this._environmentWindow as IEnvironmentDtmUiHostFdt3;
            if (environmentWebUiHost == null)
            {
                throw new EnvironmentNotImplementedException(null, typeof(IEnvironmentDtmUiHostFdt3), ek(775159094));
            }
            // Package path and start page come from LocateDtmWebUi in Execute.
            this._webUiHost = environmentWebUiHost.AddWebUi(this._webUiPackageManager.WebUiPackagePath, this._webUiPackageManager.StartPage, this.DtmId, ((ITypeInfoProviderFdt3)this._container.DtmDeviceTypeInfo).ID);
            // The bridge connects the DTM's JSON messaging to the web UI's message events, but
            // subscribes to the DTM only when the web UI calls Init on it.
            this._messaging = new DtmWebUiMessaging(this, this._container, this.GetDtmUiMessagingJson(), this._webUiHost.DtmWebUiMessageEvents);
            var webTrace = new DtmWebTrace(this, this._container);
            var initArgument = new DtmWebUiFunctionInitArguments
            {
                SystemTag = this.DtmId,
                InvokeId = this.InvokeId.ToString("D"),
                FunctionId = this.FunctionId,
                AsyncId = GenerateAsyncId(),
                ShowIdentificationArea = true,
                InitData = this._args.WebUiFunctionInfo.InitData
            };
            // Init completes asynchronously through InitCallback on this object.
            this._webUiHost.DtmWebUiFunction.InitAsync(initArgument, this, this._messaging, webTrace);
            this._container.OnDtmUiOpened(GuidConverter.GuidToString(this.InvokeId));
            this._internalState.Transient(DtmUiState.PresentationActive);
            // Shown last, so the state is already PresentationActive and all setup above is done
            // before the modal dialog runs; form is null on the window path.
            form?.ShowModal();
        }
        /// <summary>
        /// Each call yields a new GUID string; used for both InitAsync and CloseAsync.
        /// </summary>
        private static string GenerateAsyncId()
        {
            return Guid.NewGuid().ToString("D");
        }

        private void CloseUiHost()
        {
            if (this._environmentWindow != null)
            {
                this._environmentWindow.CloseWindow();
                // Clearing the field makes a second call do nothing.
                this._environmentWindow = null;
            }
        }
        /// <summary>
        /// The container is told before UiClosed subscribers, the order that EndCloseRequest relies
        /// on. The handler is copied to a local first, so a subscriber removed in between does not
        /// cause a null invocation.
        /// </summary>
        private void OnUiHostClosed(FunctionResult result)
        {
            if (this._container != null)
            {
                this._container.OnUiContainerClosed(this);
            }
            var handler = this.UiClosed;
            if (handler != null)
            {
                handler(this.InvokeId, result);
            }
        }

        /// <summary>
        /// Fire and forget: exceptions in the action do not reach the caller and are reported to
        /// the container as a failed GUI open.
        /// </summary>
        private void SynchronizePost(Action action)
        {
            this._synchronizationContext.Post(delegate
            {
                try
                {
                    action();
                }
                catch (Exception)
                {
                    this._container.OnGuiOpenFailed(this);
                }
            });
        }
        /// <summary>
        /// Posts the action and blocks the calling thread until it has run. The finally sets the
        /// event even when the action throws, so the wait cannot hang on an exception, which goes
        /// to OnGuiOpenFailed instead of the caller.
        /// </summary>
        private void SynchronizeSend(Action action)
        {
            ManualResetEvent processed = new ManualResetEvent(false);
            this._synchronizationContext.Post(delegate
            {
                try
                {
                    action();
                }
                catch (Exception)
                {
                    this._container.OnGuiOpenFailed(this);
                }
                finally
                {
                    processed.Set();
                }
            });
            processed.WaitOne();
        }
    }

    /// <summary>
    /// Routes the web UI's trace calls into the DTM log, filtered by the configured FDT3 trace
    /// level.
    /// </summary>
    internal class DtmWebTrace : DtmContainerFdt3WorkerBase, IWebTrace
    {
        public DtmWebTrace(
            IBaseAspects baseAspects,
            IDtmContainerFdt3 dtmContainer)
            : base(baseAspects, dtmContainer)
        {
        }
        void IWebTrace.Trace(WebTraceLevel traceLevel, string messageId, string message, string asyncId)
        {
            // A null or empty asyncId produces no log parameters rather than an empty one.
            var logParams = string.IsNullOrEmpty(asyncId) ? new object[] { } : new object[] { asyncId };
            LogEventTypeEnum logEventType = TraceCallback.ToLogEventType(traceLevel);
            this.LogDtmEvent(logEventType, messageId, message, logParams);
        }
        bool IWebTrace.IsTraceLevelEnabled(WebTraceLevel level)
        {
            TraceEventType configuredTraceLevel = InternalFactoryFdt3.GetFdt3TraceLevel(base.Settings, TraceEventType.Info);
            // Bitwise test with Info as the fallback level: the level counts as enabled when its
            // mapped TraceEventType shares any flag with the configured one.
            return (TraceCallback.ToTraceEventType(level) & configuredTraceLevel) != 0;
        }
    }

    /// <summary>
    /// Requests from the web UI go out to the DTM by request id and come back through per-request
    /// callbacks; DTM events are pushed to the web UI from Init until Terminate.
    /// </summary>
    internal class DtmWebUiMessaging : DtmContainerFdt3WorkerBase, IDtmWebUiMessaging
    {
        private readonly IDtmUiMessagingJson messaging;
        private readonly IDtmWebUiMessageEvents guiMessageEvents;
        /// <summary>
        /// Pending requests keyed by request id and guarded by _lockAsyncResult;
        /// CancelSendMessagesAsync finds its target here.
        /// </summary>
        private readonly Dictionary<string, IAsyncResult> asyncResults;
        private readonly object _lockAsyncResult;
        private readonly object _lockTerminate = new object();
        /// <summary>
        /// Guarded by _lockTerminate, so Terminate unsubscribes at most once.
        /// </summary>
        private bool _terminated;

        public DtmWebUiMessaging(IBaseAspects baseAspects, IDtmContainerFdt3 dtmContainer, IDtmUiMessagingJson messaging, IDtmWebUiMessageEvents guiMessageEvents) : base(baseAspects, dtmContainer)
        {
            this.messaging = messaging;
            this.guiMessageEvents = guiMessageEvents;
            asyncResults = new Dictionary<string, IAsyncResult>();
            _lockAsyncResult = new object();
            _terminated = false;
        }

        void IDtmWebUiMessaging.Init(string tag, string sessionId, int functionId, string functionInvokeId)
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.Init()", "start");

            RegisterEvents();
        }

        /// <summary>
        /// The helper travels as async state and carries the request id and the web UI callback.
        /// The completion delegate always answers the web UI: with the DTM response, or with an
        /// operation-failed error under the same id if EndSendMessagesJson throws. The pending
        /// entry is removed in finally either way. If starting the send throws, the callback gets
        /// an error response at once.
        /// </summary>
        void IDtmWebUiMessaging.SendMessagesAsync(FdtFitsRequest request, SendMessagesAsyncCallback callback)
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.SendMessagesAsync()", "start");
            try
            {
                var requestInfo = new CallbackInvokationHelper(request, callback);

                var result = this.messaging.BeginSendMessagesJson(request, delegate (IAsyncResult ar)
                {
                    CallbackInvokationHelper callInfo = (CallbackInvokationHelper)ar.AsyncState;
                    this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.SendMessagesAsync()", "callback");
                    FdtFitsResponse response;
                    try
                    {
                        response = this.messaging.EndSendMessagesJson(ar);
                    }
                    catch (Exception ex)
                    {
                        this.LogDtmEvent(LogEventTypeEnum.Critical, "IDtmWebUiMessaging.SendMessagesAsync()", "operation failed", ex);
                        response = new FdtFitsResponse
                        {
                            id = callInfo.GetRequestId(),
                            error = DtmMessageConvertor.BuildErrorOfOperationFailed(ex),
                        };
                    }
                    finally
                    {
                        lock (this._lockAsyncResult)
                        {
                            this.asyncResults.Remove(callInfo.GetRequestId());
                        }
                    }

                    callInfo.InvokeCallback(response);
                }, requestInfo);

                // Add throws for an id that is already pending, and the catch below turns that
                // into an error response.
                lock (this._lockAsyncResult)
                {
                    this.asyncResults.Add(request.id, result);
                }
            }
            catch (Exception ex)
            {
                this.LogDtmEvent(LogEventTypeEnum.Error, "IDtmWebUiMessaging.SendMessagesAsync()", "Exception catched: " + ex.GetType().FullName, ex);

                var resp = new FdtFitsResponse
                {
                    id = request.id,
                    error = DtmMessageConvertor.BuildErrorOfOperationFailed(ex),
                };
                callback.Invoke(resp);
            }
        }

        /// <summary>
        /// The async id is looked up as a request id; unknown or already completed ids are answered
        /// Failed without calling the DTM. The lock covers only the lookup. Any exception from the
        /// cancel is logged, FdtException as Error and others as Critical, and answered Failed;
        /// only a clean return is answered Ok.
        /// </summary>
        void IDtmWebUiMessaging.CancelSendMessagesAsync(string asyncId, CancelSendMessagesAsyncCallback callback)
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.CancelSendMessagesAsync()", "start");
            IAsyncResult result;
            lock (this._lockAsyncResult)
            {
                if (!this.asyncResults.TryGetValue(asyncId, out result))
                {
                    callback.Invoke(asyncId, FdtFitsCancelResult.Failed);
                    return;
                }
            }

            try
            {
                this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.CancelSendMessagesAsync()", "calling messaging");
                this.messaging.CancelSendMessagesJson(result);
                callback.Invoke(asyncId, FdtFitsCancelResult.Ok);
            }
            catch (FdtException ex)
            {
                this.LogDtmEvent(LogEventTypeEnum.Error, "IDtmWebUiMessaging.CancelSendMessagesAsync()", "FdtException catched", ex);
                callback.Invoke(asyncId, FdtFitsCancelResult.Failed);
            }
            catch (Exception ex)
            {
                this.LogDtmEvent(LogEventTypeEnum.Critical, "IDtmWebUiMessaging.CancelSendMessagesAsync()", "Exception catched", ex);
                callback.Invoke(asyncId, FdtFitsCancelResult.Failed);
            }
        }
        /// <summary>
        /// The first call unsubscribes from the DTM events; later calls return at once.
        /// </summary>
        void IDtmWebUiMessaging.Terminate(string unused)
        {
            lock (_lockTerminate)
            {
                if (_terminated)
                {
                    return;
                }
                UnregisterEvents();
                _terminated = true;
            }
        }
        /// <summary>
        /// Adds the four handlers that UnregisterEvents removes again.
        /// </summary>
        private void RegisterEvents()
        {
            this.messaging.DtmSpecificEventOccuredJson += this.OnDtmSpecificEventOccured;
            this.messaging.TransactionStarted += this.OnTransactionStarted;
            this.messaging.TransactionCommittedJson += this.OnTransactionCommitted;
            this.messaging.TransactionClosed += this.OnTransactionClosed;
        }

        private void UnregisterEvents()
        {
            this.messaging.DtmSpecificEventOccuredJson -= this.OnDtmSpecificEventOccured;
            this.messaging.TransactionStarted -= this.OnTransactionStarted;
            this.messaging.TransactionCommittedJson -= this.OnTransactionCommitted;
            this.messaging.TransactionClosed -= this.OnTransactionClosed;
        }

        /// <summary>
        /// Each of these handlers logs and forwards the DTM event unchanged to the web UI's message
        /// events.
        /// </summary>
        private void OnDtmSpecificEventOccured(DtmWebUiMessage[] messages)
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.OnDtmSpecificEventOccured()", "start");
            this.guiMessageEvents.DtmSpecificEventOccured(messages);
        }

        private void OnTransactionStarted()
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.OnTransactionStarted()", "start");
            this.guiMessageEvents.TransactionStarted();
        }

        private void OnTransactionCommitted(FdtFitsDataSubSetInfo[] items)
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.OnTransactionCommited()", "start");
            this.guiMessageEvents.TransactionCommitted(items);
        }

        private void OnTransactionClosed()
        {
            this.LogDtmEvent(LogEventTypeEnum.Info, "IDtmWebUiMessaging.OnTransactionClosed()", "start");
            this.guiMessageEvents.TransactionClosed();
        }

        /// <summary>
        /// Passed as the AsyncState of the DTM call, so the completion delegate gets the request id
        /// and callback from the IAsyncResult.
        /// </summary>
        private class CallbackInvokationHelper
        {
            private readonly SendMessagesAsyncCallback callback;
            private readonly string requestId;
            public CallbackInvokationHelper(FdtFitsRequest request, SendMessagesAsyncCallback callback)
            {
                this.requestId = request.id;
                this.callback = callback;
            }
            public string GetRequestId()
            {
                return this.requestId;
            }
            public void InvokeCallback(FdtFitsResponse result)
            {
                this.callback.Invoke(result);
            }
        }
    }
    /// <summary>
    /// Bundles the function, its web UI info with start pages and init data, and the manifest with
    /// the package file location.
    /// </summary>
    internal class UiFunctionArgs
    {
        private readonly UiFunction _uiFunction;
        private readonly WebUiFunctionInfo _webUiFunctionInfo;
        private readonly DtmWebUiManifest _webUiManifest;
        public UiFunctionArgs(UiFunction function, WebUiFunctionInfo webUiFunctionInfo, DtmWebUiManifest webUiManifest)
        {
            this._uiFunction = function;
            this._webUiFunctionInfo = webUiFunctionInfo;
            this._webUiManifest = webUiManifest;
        }
        public UiFunction UiFunction => this._uiFunction;
        public WebUiFunctionInfo WebUiFunctionInfo => this._webUiFunctionInfo;
        public DtmWebUiManifest DtmWebUiManifest => this._webUiManifest;
    }
    /// <summary>
    /// Resolves the start page and package file for one function; WebUiPackagePath and StartPage
    /// are read after LocateDtmWebUi and stay null if nothing is found.
    /// </summary>
    internal class WebUiPackageManager : DtmContainerFdt3WorkerBase
    {
        private readonly UiFunctionArgs _args;
        private readonly ITypeInfoProviderFdt3 _typeInfo;

        public WebUiPackageManager(IBaseAspects baseAspects, IDtmContainerFdt3 dtmContainer, UiFunctionArgs args)
            : base(baseAspects, dtmContainer)
        {
            this._typeInfo = (ITypeInfoProviderFdt3)dtmContainer.DtmDeviceTypeInfo;
            this._args = args ?? throw new ArgumentNullException(ek(775143873));
        }
        private string _webUiPackagePath;
        public string WebUiPackagePath
        {
            get { return this._webUiPackagePath; }
        }
        private string _startPage;
        public string StartPage
        {
            get { return this._startPage; }
        }
        /// <summary>
        /// Picks the start page for the current UI culture name, then falls back to a second fixed
        /// language. The package is looked up only when a start page matched. Problems are only
        /// logged, and every exception is caught, so callers must cope with a null path or page.
        /// </summary>
        public void LocateDtmWebUi()
        {
            try
            {
                var startPageInfo = SelectStartPageByLanguage(this._args, CultureInfo.CurrentUICulture.Name) ?? SelectStartPageByLanguage(this._args, ek(775143924));
                if (startPageInfo != null)
                {
                    this._startPage = startPageInfo.Path;
                    this._webUiPackagePath = FindWebUiPackage(this._args, this._typeInfo.DtmRootPath);
                    if (string.IsNullOrEmpty(this._webUiPackagePath))
                    {
                        this.LogDtmEvent(LogEventTypeEnum.Error, ek(775158928), string.Format(ek(775143928), this._args.UiFunction.FunctionId));
                    }
                }

                // Also reached when no start page matched; the path is then still null, so this
                // logs.
                if (string.IsNullOrEmpty(this._webUiPackagePath) || !File.Exists(this._webUiPackagePath))
                {
                    this.LogDtmEvent(LogEventTypeEnum.Error, ek(775158928), ek(775143783) + this._webUiPackagePath + ek(775143703));
                }
            }
            catch (Exception ex)
            {
                this.LogDtmEvent(LogEventTypeEnum.Error, ek(775158928), ek(775143694), ex);
            }
        }

        /// <summary>
        /// Exact, case-insensitive match on the full culture name: "de-DE" matches "DE-de" but not
        /// "de". The first match in StartPages order wins.
        /// </summary>
        private static StartPageInfo SelectStartPageByLanguage(UiFunctionArgs function, string language)
        {
            string lang = language;
            return function.WebUiFunctionInfo.StartPages.FirstOrDefault(si => string.Compare(si.Language, lang, StringComparison.InvariantCultureIgnoreCase) == 0);
        }

        /// <summary>
        /// Combines the container file's Path.LocalPath with Name, or uses Name alone when Path is
        /// null. A relative result is placed under the GUI folder derived from the DTM root, which
        /// must itself be rooted or NotImplementedException is thrown. Returns null when the
        /// manifest names no container file.
        /// </summary>
        private static string FindWebUiPackage(UiFunctionArgs args, string dtmRootFolder)
        {
            string packagePath = null;
            var containerFileInfo = args.DtmWebUiManifest.ContainerFileInfo;
            if (containerFileInfo != null && !string.IsNullOrEmpty(containerFileInfo.Name))
            {
                packagePath = containerFileInfo.Path != null ? Path.Combine(containerFileInfo.Path.LocalPath, containerFileInfo.Name) : containerFileInfo.Name;
                if (!Path.IsPathRooted(packagePath))
                {
                    if (!Path.IsPathRooted(dtmRootFolder))
                    {
                        throw new NotImplementedException(ek(775143638));
                    }
                    packagePath = Path.Combine(DeploymentAndRegistryFdt3.GetDtmGuiFolder(DeploymentAndRegistryFdt3.GetDtmRootFolder(dtmRootFolder)), packagePath);
                }
                // Passing the path through Uri turns it into a normalized local path; for example
                // "C:\a\b\..\p.zip" becomes "C:\a\p.zip".
                packagePath = new Uri(packagePath).LocalPath;
            }
            return packagePath;
        }
    }
}
