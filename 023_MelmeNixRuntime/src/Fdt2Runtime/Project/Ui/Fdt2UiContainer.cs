/*
 * Hosts one DTM user interface function through the states Init, Initializing, UiCreated, Closing
 * and Closed, and every state check and change runs under one lock. Opening creates a UI proxy
 * through IObjectLoader, then either completes BeginInit and EndInit at once (Initialize) or
 * finishes in InitAsyncCallback, which also executes the function and reports the outcome through
 * the DTM container's events. Closing runs a Fdt2UiFunctionCloseJob between BeginCloseRequest and
 * EndCloseRequest, and FinishCloseUiJob uses its result to decide on UiClosed, release and
 * disposal. A close asked for by the DTM UI itself can end in a prompt to force it.
 */
using System;
using System.Globalization;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.ComponentImplementation.ProxyHost;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Fdt2Runtime.Project.Actions;
using MelmeNix.Runtime.Fdt2Runtime.Project.Ui;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Trace;

namespace MelmeNix.Runtime.Fdt2Runtime.Project.Ui
{
    internal abstract class Fdt2UiContainer : BaseAspects, IDisposable
    {
        /// <summary>
        /// After the constructor, only VerifyAndTransitState changes the state. Successful use runs
        /// Init, Initializing, UiCreated, Closing, Closed; EndCloseRequest and FinishCloseUiJob
        /// move Closing back to UiCreated when the close job throws or its result is not Closed.
        /// </summary>
        private enum State
        {
            Init,
            Initializing,
            UiCreated,
            Closing,
            Closed
        }

        private readonly object _syncRoot = new object();
        private State _state;
        private Fdt2DtmContainer _dtmContainer;
        private readonly IEnvironmentGui _environmentGui;
        private readonly DtmUiManifest _uiManifest;
        private readonly UiFunctionInfo _uiFunctionInfo;
        private readonly UiFunction _uiFunction;
        private readonly ReferenceHolder _containerHolder;

        /// <summary>
        /// Raised with InvokeId and the UI's FunctionResult, only when a close result has CloseHost
        /// set, just before Release.
        /// </summary>
        internal event Action<Guid, FunctionResult> UiClosed;

        protected Fdt2UiContainer(BaseAspects baseAspects, Fdt2DtmContainer dtmContainer, IEnvironmentGui environmentGui, DtmUiManifest uiManifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction)
            : base(baseAspects)
        {
            _state = State.Init;
            _dtmContainer = dtmContainer;
            _environmentGui = environmentGui;
            _uiManifest = uiManifest;
            _uiFunctionInfo = uiFunctionInfo;
            _uiFunction = uiFunction;

            _containerHolder = new ReferenceHolder(_dtmContainer.ClientReferences, this, "Fdt2UiContainer");

            // One new id per container. It goes to BeginInit, the initialized event args,
            // OnDtmUiOpened as a string and UiClosed handlers, so all of them name the same UI
            // invocation.
            InvokeId = Guid.NewGuid();
        }

        internal Guid InvokeId { get; private set; }
        protected IDtmUiFunction DtmUiFunction { get; private set; }
        internal UiFunction Function { get { return _uiFunction; } }
        protected string DtmId { get { return _dtmContainer.DtmId; } }

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Opens the UI synchronously. On any failure, also in creating the proxy, Release detaches
        /// this container from the DTM container before the exception is rethrown.
        /// </summary>
        internal void Initialize()
        {
            VerifyAndTransitState(State.Init, State.Initializing);

            try
            {
                // Init blocks until EndInit returns, so a successful Initialize leaves the UI
                // initialized, labeled and in UiCreated; unlike the asynchronous path it does not
                // call ExecuteFunction, which Execute does later.
                string dtmRootPath = CreateUiFunction();
                Init(dtmRootPath);
                string text = string.Format(CultureInfo.InvariantCulture, "Set IDtmUiFunction.SystemGuiLabel to '{0}'.", _dtmContainer.DtmTag);
                LogDtmEvent(LogEventTypeEnum.fdtInfo, text);
                DtmUiFunction.DtmSystemGuiLabel = _dtmContainer.DtmTag;
                VerifyAndTransitState(State.Initializing, State.UiCreated);
            }
            catch (Exception)
            {
                Release();
                throw;
            }
        }

        /// <summary>
        /// The null, true and false values of modal mean no mode requirement, modal and non-modal.
        /// A mode the proxy does not implement throws before BeginInit is called, and Release is
        /// called for it as for any later failure.
        /// </summary>
        internal void AsyncInitializeAndExecute(bool? modal)
        {
            VerifyAndTransitState(State.Init, State.Initializing);

            string dtmRootPath = CreateUiFunction();
            try
            {
                if (modal.HasValue)
                {
                    if (modal.Value)
                    {
                        if (!(DtmUiFunction is IDtmUiFunctionModal))
                            throw new FdtInvalidValueException("Could not open the UI Function in modal mode while it has not implemented the interface IDtmUiFunctionModal.");
                    }
                    else
                    {
                        if (!(DtmUiFunction is IDtmUiFunctionNonModal))
                            throw new FdtInvalidValueException("Could not open the UI Function in non-modal mode while it has not implemented the interface IDtmUiFunctionNonModal.");
                    }
                }

                var userInfo = UserInformation.GetFdt2UserInfo(_dtmContainer.ProjectName);
                IDtm dtm = _dtmContainer.Dtm;
                int traceLevel = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"Fdt2TraceLevel\"]", 0);
                DtmUiFunction.TraceLevel = (TraceEventType)traceLevel;

                try
                {
                    // Passing InitAsyncCallback means a successful BeginInit only starts
                    // initialization: this method returns with the state still Initializing, and
                    // the callback does the rest.
                    DtmUiFunction.BeginInit(dtmRootPath, _uiFunctionInfo.FunctionId, _uiFunctionInfo.InitData,
                                                dtm.ActiveType, dtm.DtmUiMessaging,
                                                userInfo, _dtmContainer.FrameCallback,
                                                UiCloseRequest, InvokeId, _dtmContainer.ShowIdentificationArea,
                                                null, InitAsyncCallback, null);
                }
                catch (Exception ex)
                {
                    // The proxy is disposed and dropped before the error is wrapped; the outer
                    // catch then calls Release, whose ClearDtmUiReference then finds null.
                    ClearDtmUiReference();
                    string details = string.Format(CultureInfo.InvariantCulture, "Failed to initialize the user interface for function id {0}", _uiFunctionInfo.FunctionId);
                    throw new DTMException(this, _dtmContainer.DtmId, details, ex);
                }
            }
            catch (Exception)
            {
                Release();
                throw;
            }
        }

        /// <summary>
        /// No exception leaves this callback. A failure in EndInit, in the state check or in
        /// ExecuteFunction is reported through OnDtmUiFunctionInitialized with IsSucceeded false
        /// and the exception, and the container is then released.
        /// </summary>
        private void InitAsyncCallback(IAsyncResult asyncResult)
        {
            DtmUiFunctionInitializedEventArgs eventArgs = new DtmUiFunctionInitializedEventArgs
            {
                DtmSystemTag = _dtmContainer.DtmId,
                FunctionId = _uiFunctionInfo.FunctionId,
                InvokeId = InvokeId
            };

            try
            {
                try
                {
                    DtmUiFunction.EndInit(asyncResult);
                }
                catch (Exception ex)
                {
                    ClearDtmUiReference();
                    string details = string.Format(CultureInfo.InvariantCulture, "Failed to initialize the user interface for function id {0}", _uiFunctionInfo.FunctionId);
                    throw new DTMException(this, _dtmContainer.DtmId, details, ex);
                }

                string text = string.Format(CultureInfo.InvariantCulture, "Set IDtmUiFunction.SystemGuiLabel to '{0}'.", _dtmContainer.DtmTag);
                LogDtmEvent(LogEventTypeEnum.fdtInfo, text);
                DtmUiFunction.DtmSystemGuiLabel = _dtmContainer.DtmTag;

                VerifyAndTransitState(State.Initializing, State.UiCreated);
                ExecuteFunction();
                eventArgs.IsSucceeded = true;
                _dtmContainer.Events.OnDtmUiFunctionInitialized(this, eventArgs);
            }
            catch (Exception ex)
            {
                eventArgs.IsSucceeded = false;
                eventArgs.FailedReason = ex;
                // The event is raised before Release because Release sets _dtmContainer to null,
                // after which its Events could not be reached.
                _dtmContainer.Events.OnDtmUiFunctionInitialized(this, eventArgs);
                Release();
            }
        }

        internal void Execute(bool? modal)
        {
            VerifyStateEqual(State.UiCreated);
            ExecuteFunction(modal);
        }

        internal IAsyncResult BeginCloseRequest(bool force, ProgressCallback progressCallback, AsyncCallback asyncCallback, object asyncState)
        {
            // The check and the move to Closing are one locked step, so of two concurrent close
            // requests only the first proceeds; the second gets InvalidOperationException, which
            // both close jobs report as Closed.
            VerifyAndTransitState(State.UiCreated, State.Closing);

            Fdt2UiFunctionCloseJob job = new Fdt2UiFunctionCloseJob(DtmUiFunction, force, progressCallback, asyncCallback, asyncState);
            job.StartJob();
            return job;
        }

        internal Fdt2CloseJobResult EndCloseRequest(IAsyncResult asyncResult)
        {
            if (asyncResult == null)
                throw new ArgumentNullException("asyncResult");
            Fdt2UiFunctionCloseJob job = asyncResult as Fdt2UiFunctionCloseJob;
            if (job == null)
            {
                string s = string.Format("Wrong async result to end the close DTM UI operation. Expexted type [{0}], actual type [{1}]",
                    typeof(Fdt2UiFunctionCloseJob).Name, asyncResult.GetType().FullName);
                throw new InvalidOperationException(s);
            }

            try
            {
                job.EndJob(true);
            }
            catch (Exception)
            {
                // When ending the job throws, the state returns to UiCreated so the UI still
                // counts as open and a new close can start; FinishCloseUiJob is skipped.
                VerifyAndTransitState(State.Closing, State.UiCreated);
                throw;
            }

            Fdt2CloseJobResult closeResult = job.Result;
            FinishCloseUiJob(closeResult);
            return closeResult;
        }

        protected virtual void Dispose(bool disposing)
        {
            if (_containerHolder != null)
                _containerHolder.Dispose();
        }

        protected virtual void ExecuteFunction(bool? modal = null)
        {
            _dtmContainer.OnDtmUiOpened(GuidConverter.GuidToString(InvokeId));
        }

        protected virtual void OnCloseFinished(bool closeHost)
        {
        }

        protected void AskUserToForceCloseUi(bool hasUnexpectedError)
        {
            ISynchronizationContext syncContext = IocContainer.Resolve<ISynchronizationContext>();
            if (syncContext == null)
                return;
            Action action = new Action(() =>
            {
                if (_environmentGui == null || _dtmContainer == null)
                    return;
                bool forceCloseUi = _environmentGui.NotifyUiFunctionFailedToClose(_dtmContainer.DtmId, Function, _dtmContainer.DtmTag, hasUnexpectedError);
                if (!forceCloseUi)
                    return;
                // A declined prompt leaves the UI open. Accepting runs a forced synchronous close,
                // which sets CloseHost even when the UI refuses or fails, so UiClosed is raised
                // and the container released; a container no longer in UiCreated is reported as
                // Closed instead.
                Fdt2UiContainerSyncCloseJob closeJob = new Fdt2UiContainerSyncCloseJob(this);
                closeJob.Execute(true);
            });
            syncContext.Post(action);
        }

        /// <summary>
        /// Creates the proxy from the DTM's Fdt2TypeInfoProvider and the manifest's assembly and
        /// class name, and returns the root path that BeginInit later receives. DtmUiFunction is
        /// set only once the proxy exists. Any error, such as a DtmDeviceTypeInfo of another type
        /// or a DtmId that is not a GUID string, is wrapped in a DTMException.
        /// </summary>
        private string CreateUiFunction()
        {
            IObjectLoader objectLoader = IocContainer.Resolve<IObjectLoader>();
            string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmUiContainerCreatingUserInterfaceObject,
                ((ExecutableFunction)_uiFunction).FunctionId, _uiManifest.AssemblyInfo.Name, _uiFunctionInfo.ClassName);
            LogDtmEvent(LogEventTypeEnum.fdtInfo, message);

            string dtmRootPath;
            try
            {
                Fdt2TypeInfoProvider typeInfo = (Fdt2TypeInfoProvider)_dtmContainer.DtmDeviceTypeInfo;
                DtmObjectLoadingInfo objectLoadingInfo = new DtmObjectLoadingInfo
                {
                    DtmTypeId = typeInfo.DtmTypeId,
                    DtmRootPath = typeInfo.DtmRootPath,
                    DtmObjectRef = new DynamicClassReference(_uiManifest.AssemblyInfo, _uiFunctionInfo.ClassName),
                    DtmSystemTag = new Guid(DtmId)
                };
                IDtmUiFunction function = objectLoader.CreateDtmUiFunctionProxy(objectLoadingInfo);
                dtmRootPath = objectLoadingInfo.DtmRootPath;
                DtmUiFunction = function;
            }
            catch (Exception ex)
            {
                string details = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmUiContainerCreatingUserInterfaceForFunctionFailed,
                    _uiFunctionInfo.FunctionId);
                throw new DTMException(this, _dtmContainer.DtmId, details, ex);
            }

            message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmUiContainerCreateCallingInitOnUserInterface, ((ExecutableFunction)_uiFunction).FunctionId);
            LogDtmEvent(LogEventTypeEnum.fdtInfo, message);
            return dtmRootPath;
        }

        private void Init(string dtmRootPath)
        {
            var userInfo = UserInformation.GetFdt2UserInfo(_dtmContainer.ProjectName);
            IDtm dtm = _dtmContainer.Dtm;
            int traceLevel = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"Fdt2TraceLevel\"]", 0);
            DtmUiFunction.TraceLevel = (TraceEventType)traceLevel;

            try
            {
                var asynciresult = DtmUiFunction.BeginInit(dtmRootPath, _uiFunctionInfo.FunctionId, _uiFunctionInfo.InitData,
                                            dtm.ActiveType, dtm.DtmUiMessaging,
                                            userInfo, _dtmContainer.FrameCallback,
                                            UiCloseRequest, InvokeId, _dtmContainer.ShowIdentificationArea,
                                            null, null, null);
                // No callback was given to BeginInit, so EndInit here blocks until the DTM UI has
                // initialized.
                DtmUiFunction.EndInit(asynciresult);
            }
            catch (Exception ex)
            {
                ClearDtmUiReference();
                string details = string.Format(CultureInfo.InvariantCulture, "Failed to initialize the user interface for function id {0}", _uiFunctionInfo.FunctionId);
                throw new DTMException(this, _dtmContainer.DtmId, details, ex);
            }
        }

        /// <summary>
        /// A normal close gives Closed with CloseHost true: UiClosed is raised, the container is
        /// released, and the state becomes Closed before disposal. A refusal without force gives
        /// CanceledByUi with CloseHost false, so the state just returns to UiCreated. A forced
        /// close that the UI refuses gives CanceledByUi with CloseHost true: UiClosed is raised and
        /// the container released, yet the state returns to UiCreated because the result is not
        /// Closed.
        /// </summary>
        private void FinishCloseUiJob(Fdt2CloseJobResult closeResult)
        {
            try
            {
                OnCloseFinished(closeResult.CloseHost);
            }
            finally
            {
                if (closeResult.CloseHost)
                {
                    RaiseUiClosed(closeResult.FunctionResult);
                    Release();
                }

                // Dispose if really is closed
                if (closeResult.Result == Fdt2CloseJobResult.CloseResult.Closed)
                {
                    VerifyAndTransitState(State.Closing, State.Closed);
                    Dispose();
                }
                else
                {
                    VerifyAndTransitState(State.Closing, State.UiCreated);
                }
            }
        }

        /// <summary>
        /// The first call notifies the DTM container, disposes the holder and drops the reference;
        /// later calls find _dtmContainer null and only clear the UI reference.
        /// </summary>
        private void Release()
        {
            if (_dtmContainer != null)
            {
                _dtmContainer.OnUiContainerClosed(this);
                _containerHolder.Dispose();
                _dtmContainer = null;
            }
            ClearDtmUiReference();
        }

        /// <summary>
        /// When DtmUiFunction is already null the type test fails and only the null assignment
        /// runs, so repeated calls do nothing more.
        /// </summary>
        private void ClearDtmUiReference()
        {
            if (DtmUiFunction as IDisposable != null)
                ((IDisposable)DtmUiFunction).Dispose();
            DtmUiFunction = null;
        }

        private void VerifyStateEqual(State expectedState)
        {
            lock (_syncRoot)
            {
                if (_state != expectedState)
                {
                    string s = string.Format(CultureInfo.InvariantCulture, "Invalid state of Fdt2DtmUiContainer, excpected {0}, actual {1}.", expectedState, _state);
                    throw new InvalidOperationException(s);
                }
            }
        }

        /// <summary>
        /// On a mismatch the state stays unchanged and the message names both states; for example,
        /// a second Initialize after a successful one fails with expected Init, actual UiCreated.
        /// </summary>
        private void VerifyAndTransitState(State expectedState, State targetState)
        {
            lock (_syncRoot)
            {
                if (_state != expectedState)
                {
                    string s = string.Format(CultureInfo.InvariantCulture, "Invalid state of Fdt2DtmUiContainer, excpected {0}, actual {1}.", expectedState, _state);
                    throw new InvalidOperationException(s);
                }
                _state = targetState;
            }
        }

        /// <summary>
        /// Given to BeginInit as the DTM UI's way to ask for its own close. Every exception from
        /// starting that close is swallowed, so none reaches the UI's call.
        /// </summary>
        private void UiCloseRequest()
        {
            try
            {
                TypicalCloseUiAsync();
            }
            catch
            {
            }
        }

        private void TypicalCloseUiAsync()
        {
            var closeJob = new Fdt2UiContainerAsyncCloseJob(this);
            // A non-forced close; if the state is not UiCreated, the job reports Closed at once
            // and no prompt follows.
            closeJob.Start(false, (closeResult) =>
            {
                if (closeResult.Result != Fdt2CloseJobResult.CloseResult.Closed && _environmentGui != null)
                {
                    // A refusal by the UI counts as expected; any other result that is not Closed,
                    // such as UiHasThrownUnexpectedException, is shown to the user as an
                    // unexpected error.
                    bool hasUnexpectedError = closeResult.Result != Fdt2CloseJobResult.CloseResult.CanceledByUi;
                    AskUserToForceCloseUi(hasUnexpectedError);
                }
            });
        }

        private void RaiseUiClosed(FunctionResult result)
        {
            Action<Guid, FunctionResult> handlers = UiClosed;
            if (handlers != null)
                handlers(InvokeId, result);
        }

        private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            _dtmContainer.LogDtmEvent(eventType, message, parameters);
        }
    }
}
