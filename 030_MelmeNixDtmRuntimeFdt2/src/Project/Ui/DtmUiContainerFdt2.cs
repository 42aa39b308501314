/*
 * Hosts one UI function of a DTM. It loads the UI function proxy through the object loader,
 * initializes it either synchronously or with a completion callback, lets a subclass present it,
 * and runs the close handshake. A state guarded by a lock moves from Init to Initializing to
 * UiCreated, then to Closing, and from there to Closed or back to UiCreated. Each public entry
 * point checks for the state it needs, so Initialize or AsyncInitializeAndExecute must run before
 * Execute or BeginCloseRequest. A setup failure drops the client reference held on the DTM
 * container and disposes the proxy. Close requests that come from the UI function itself start an
 * asynchronous close job, and a close that does not succeed can lead to asking the user whether to
 * force it.
 */
using System;
using System.Globalization;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager;
using MelmeNix.DtmRuntime.Fdt2.Project.Actions;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui {
  /// <summary>
  /// Subclasses decide in ExecuteFunction how the UI is presented; the base version only reports
  /// the opened UI to the DTM container under the invocation id.
  /// </summary>
  internal abstract class DtmUiContainerFdt2 : BaseAspectsFdt2, IDisposable, IDtmUiContainerFdt2 {

    /// <summary>
    /// CheckState and ChangeState both lock on this object, so a check and the transition that
    /// follows it happen as one step with respect to each other.
    /// </summary>
    private readonly Object stateLock;

    /// <summary>
    /// Only ChangeState writes this, and only when the current value is exactly the state the
    /// caller expects.
    /// </summary>
    private DtmUiContainerFdt2.ContainerState state;


    /// <summary>
    /// Not readonly, because ReleaseContainer sets it to null after disposing the reference holder;
    /// some later paths check for null before using it.
    /// </summary>
    private IDtmContainerFdt2 dtmContainer;

    private readonly IEnvironmentGui environmentGui;

    private readonly DtmUiManifest uiManifest;

    private readonly UiFunctionInfo uiFunctionInfo;

    private readonly UiFunction uiFunction;

    /// <summary>
    /// Created against the container's ClientReferences with this object and a fixed key, and
    /// disposed in ReleaseContainer and in Dispose.
    /// </summary>
    private readonly ReferenceHolder referenceHolder;

    /// <summary>
    /// A new GUID for each container instance, passed to BeginInit and used as the key in UiClosed,
    /// OnDtmUiOpened and the initialization event.
    /// </summary>
    private System.Guid invokeId;

    /// <summary>
    /// Set by CreateUiFunctionObject; it is null before that and again after ReleaseUiFunction.
    /// </summary>
    private Fdt.Dtm.Ui.IDtmUiFunction dtmUiFunction;

    private bool isFrameRefuseToOpen;

    protected DtmUiContainerFdt2(IBaseAspects aspects, IDtmContainerFdt2 dtmContainer, IEnvironmentGui environmentGui,
      DtmUiManifest uiManifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction) : base(aspects) {
      stateLock = new Object();
      state = DtmUiContainerFdt2.ContainerState.Init;
      this.dtmContainer = dtmContainer;
      this.environmentGui = environmentGui;
      this.uiManifest = uiManifest;
      this.uiFunctionInfo = uiFunctionInfo;
      this.uiFunction = uiFunction;
      // Holds a client reference on the DTM container for as long as this UI container keeps it.
      referenceHolder = new ReferenceHolder(((IDtmContainer)this.dtmContainer).ClientReferences, this, "UI_CONTAINER_REFERENCE");
      // Each container gets its own invocation id at construction, so two opens of the same
      // function can be told apart.
      SetInvokeId(Guid.NewGuid());
    }

    /// <summary>
    /// Raised only from OnCloseJobFinished, and only when the close result asks to close the host;
    /// it passes the invocation id and the function's result.
    /// </summary>
    public event Action<Guid, Fdt.Dtm.Functions.FunctionResult> UiClosed;

    /// <summary>
    /// Identifiziert einen spezifischen Aufruf einer Funktion innerhalb eines DTM.
    /// </summary>
    public Guid InvokeId {
      get {
        return invokeId;
      }
    }

    private void SetInvokeId(
    Guid value) {
      invokeId = value;
    }

    /// <summary>
    /// Referenz der Benutzeroberflächenfunktion.
    /// </summary>
    protected IDtmUiFunction DtmUiFunction {
      get {
        return dtmUiFunction;
      }
    }

    private void SetDtmUiFunction(
    IDtmUiFunction value) {
      dtmUiFunction = value;
    }

    /// <summary>
    /// Repräsentiert die spezifischen Informationen für Funktionen mit einer Benutzeroberfläche.
    /// </summary>
    public UiFunction Function {
      get {
        return uiFunction;
      }
    }

    /// <summary>
    /// Gibt an, ob das Öffnen der formellen Benutzeroberfläche des DTM durch das Frame verweigert wurde.
    /// </summary>
    /// <remarks>
    /// Dies ist normalerweise nur dann der Fall, wenn eine andere Instanz eine modale Benutzerschnittstellenfunktion
    /// eines DTM geöffnet hat.
    /// </remarks>
    public bool IsFrameRefuseToOpen {
      get {
        return isFrameRefuseToOpen;
      }
      protected set {
        isFrameRefuseToOpen = value;
      }
    }

    /// <summary>
    /// Die Dtm-Instanz-Id.
    /// </summary>
    protected String DtmId {
      get {
        return ((IDtmContainer)dtmContainer).DtmId;
      }
    }


    /// <summary>
    /// Gibt die vom Container verwendeten Ressourcen frei.
    /// </summary>
    public void Dispose() {
      Dispose(true);
    }

    /// <summary>
    /// Initialisiert den Container mit der Benutzerschnittstelle.
    /// </summary>
    public void Initialize() {
      // Allowed only from Init, so a second call throws InvalidOperationException before anything
      // is created.
      this.ChangeState(DtmUiContainerFdt2.ContainerState.Init, DtmUiContainerFdt2.ContainerState.Initializing);
      try {
        // Loads the proxy and returns the DTM root path that BeginInit needs.
        string rootPath = this.CreateUiFunctionObject();
        InitializeUiFunction(rootPath);
        string message = String.Format(CultureInfo.InvariantCulture, "Dtm Id {0}", dtmContainer.DtmTag);
        this.LogDtmEvent(LogEventTypeEnum.Trace, message);
        DtmUiFunction.DtmSystemGuiLabel = dtmContainer.DtmTag;
        ChangeState(DtmUiContainerFdt2.ContainerState.Initializing, DtmUiContainerFdt2.ContainerState.UiCreated);
      } catch (Exception) {
        // Any failure drops the container reference and disposes the proxy. The state stays
        // Initializing, so this container cannot be initialized again.
        this.ReleaseContainer();
        throw;
      }
    }

    /// <summary>
    /// Initialisiert asynchron den Container mit der Benutzerschnittstelle.
    /// </summary>
    public void AsyncInitializeAndExecute(bool? show) {
      ChangeState(DtmUiContainerFdt2.ContainerState.Init, DtmUiContainerFdt2.ContainerState.Initializing);
      String rootPath = this.CreateUiFunctionObject();
      try {
        // A null show skips the type check, and the function is shown according to its own type.
        // True requires a modal function and false requires a non-modal one. These exceptions
        // release the container and the UI function proxy like any later failure.
        if (show != null) {
          if (show.Value) {
            if (!(DtmUiFunction is IDtmUiFunctionModal)) {
              throw new FdtInvalidValueException("Die anzuzeigende Funktion muss eine modale Funktion sein.");
            }
          } else {
            if (!(DtmUiFunction is IDtmUiFunctionNonModal)) {
              throw new FdtInvalidValueException("Die anzuzeigende Funktion muss eine nicht modale Funktion sein.");
            }
          }
        }

        // Uses the same user, trace level and init arguments as InitializeUiFunction, but
        // BeginInit gets a completion callback instead of the call waiting on EndInit.
        Fdt.UserInfo user = InternalFactoryFdt2.CreateFdtUserInfo(this.UserInformation,
          ((IFrameProject)this.IocContainer.Resolve<IDtmRuntimeProject>(true)).ProjectName);
        IDtm element = dtmContainer.Dtm;
        // MessageTraceLevel is read with 0 as the default and cast directly to the frame trace
        // event type.
        Int32 traceLevel = this.Settings.GetSetting("MessageTraceLevel", 0);
        DtmUiFunction.TraceLevel = (Fdt.Frame.TraceEventType)traceLevel;
        try {
          DtmUiFunction.BeginInit(rootPath, uiFunctionInfo.FunctionId, uiFunctionInfo.InitData, element.ActiveType, element.DtmUiMessaging,
            user, dtmContainer.FrameCallback, new CloseMeRequestHandler(OnCloseMeRequest), InvokeId, dtmContainer.ShowIdentificationArea, null,
            delegate(IAsyncResult initResult) {
              DtmUiFunctionInitializedEventArgs eventArgs = new DtmUiFunctionInitializedEventArgs {
                DtmSystemTag = ((IDtmContainer)dtmContainer).DtmId,
                FunctionId = uiFunctionInfo.FunctionId,
                InvokeId = InvokeId
              };
              try {
                try {
                  DtmUiFunction.EndInit(initResult);
                } catch (Exception initException) {
                  this.ReleaseUiFunction();
                  String failedMessage = String.Format(CultureInfo.InvariantCulture,
                    "Die Instanziierung der GUI für die Funktion '{0}' verursachte einen Laufzeitfehler.",
                    uiFunctionInfo.FunctionId);
                  throw new DTMException(this, ((IDtmContainer)dtmContainer).DtmId, failedMessage, initException);
                }
                String traceMessage = String.Format(CultureInfo.InvariantCulture, "Dtm Id {0}", dtmContainer.DtmTag);
                this.LogDtmEvent(LogEventTypeEnum.Trace, traceMessage);
                DtmUiFunction.DtmSystemGuiLabel = dtmContainer.DtmTag;
                ChangeState(DtmUiContainerFdt2.ContainerState.Initializing, DtmUiContainerFdt2.ContainerState.UiCreated);
                // A null show lets the subclass choose modal or non-modal presentation from the
                // proxy's own type.
                ExecuteFunction(null);
                eventArgs.IsSucceeded = true;
                ((DTMProxyEvents)((IDtmContainer)dtmContainer).Events).OnDtmUiFunctionInitialized(this, eventArgs);
              } catch (Exception failure) {
                eventArgs.IsSucceeded = false;
                eventArgs.FailedReason = failure;
                if (dtmContainer != null) {
                  dtmContainer.OnGuiOpenFailed(this);
                  ((DTMProxyEvents)((IDtmContainer)dtmContainer).Events).OnDtmUiFunctionInitialized(this, eventArgs);
                }
                ReleaseContainer();
              }
            }, null);
        } catch (Exception ex) {
          this.ReleaseUiFunction();
          String message = String.Format(CultureInfo.InvariantCulture,
            "Die Instanziierung der GUI für die Funktion '{0}' verursachte einen Laufzeitfehler.",
            uiFunctionInfo.FunctionId);
          throw new DTMException(this, ((IDtmContainer)dtmContainer).DtmId, message, ex);
        }
      } catch (Exception) {
        // Covers the show-type checks and the wrapped BeginInit failure by releasing the container
        // reference and the proxy before rethrowing.
        ReleaseContainer();
        throw;
      }
    }

    /// <summary>
    /// Führt die Benutzerschnittstellenfunktion aus.
    /// </summary>
    public void Execute(bool? show) {
      // Allowed only after initialization has reached UiCreated; Execute leaves the state
      // unchanged.
      CheckState(DtmUiContainerFdt2.ContainerState.UiCreated);
      ExecuteFunction(show);
    }

    /// <summary>
    /// Initiiert das Schließen der Benutzerschnittstelle der Funktion.
    /// </summary>
    public IAsyncResult BeginCloseRequest(bool force, ProgressCallback progressCallback, AsyncCallback callback, Object asyncState) {
      // The Closing state is claimed before the job starts, so a second close request while one is
      // running throws InvalidOperationException.
      ChangeState(DtmUiContainerFdt2.ContainerState.UiCreated, DtmUiContainerFdt2.ContainerState.Closing);
      DtmUiFunctionCloseJobFdt2 job =
        new DtmUiFunctionCloseJobFdt2(DtmUiFunction, force, progressCallback, callback, asyncState);
      // The job works on the proxy with the force flag, and its completion is collected through
      // EndCloseRequest.
      job.StartJob();
      return job;
    }

    /// <summary>
    /// Beendet die Operation zum Schließen der Benutzeroberfläche der Funktion.
    /// </summary>
    public CloseJobResultFdt2 EndCloseRequest(IAsyncResult asyncResult) {
      if (asyncResult == null) {
        throw new ArgumentNullException("asyncResult");
      }
      DtmUiFunctionCloseJobFdt2 job = asyncResult as DtmUiFunctionCloseJobFdt2;
      if (job == null) {
        throw new InvalidOperationException(
          String.Format("Das übergebene IAsyncResult muss von {0} stammen. Typ ist: {1}",
            typeof(DtmUiFunctionCloseJobFdt2).Name, asyncResult.GetType().FullName));
      }
      try {
        // If ending the job throws, the state goes back to UiCreated so another close can be
        // tried.
        job.EndJob(true);
      } catch (Exception) {
        ChangeState(DtmUiContainerFdt2.ContainerState.Closing, DtmUiContainerFdt2.ContainerState.UiCreated);
        throw;
      }
      CloseJobResultFdt2 result = job.Result;
      // Applies the result (release, events, state change) before returning it to the caller.
      OnCloseJobFinished(result);
      return result;
    }

    /// <summary>
    /// Gibt nicht verwaltete Ressourcen frei und gibt optional auch verwaltete Ressourcen frei.
    /// </summary>
    protected virtual void Dispose(bool disposing) {
      // Disposes only the reference holder; subclasses dispose their own resources and call this
      // base version.
      if (referenceHolder != null) {
        referenceHolder.Dispose();
      }
    }

    /// <summary>
    /// Führt die Benutzerschnittstellenfunktion aus.
    /// </summary>
    protected virtual void ExecuteFunction(bool? show) {
      ((IDtmContainer)dtmContainer).OnDtmUiOpened(GuidConverter.GuidToString(InvokeId));
    }

    /// <summary>
    /// Handler, der aufgerufen wird, wenn der Schließvorgang beendet ist (Container wird geschlossen bzw. CloseJob wird nicht geschlossen).
    /// </summary>
    protected virtual void OnCloseFinished(bool closeHost) {

    }

    /// <summary>
    /// Fragt den Benutzer in der GUI, ob der Container für die Anwendung forciert geschlossen werden soll, ohne dass Ressourcen des Containers blockiert werden.
    /// </summary>
    protected void AskUserToForceCloseUi(bool forceEnabled) {
      // Resolving with false allows a null result; without a context there is nowhere to post the
      // question, so it is skipped.
      ISynchronizationContext context = IocContainer.Resolve<ISynchronizationContext>(false);
      if (context == null) {
        return;
      }
      // The question is posted to the context. The user is always asked, but ForceClose runs only
      // if the answer is true and forcing is enabled.
      context.Post(delegate() {
        if (environmentGui.NotifyUiFunctionFailedToClose(dtmContainer.DtmId, Function, this.dtmContainer.DtmTag, false) && forceEnabled) {
          this.ForceClose();
        }
      });
    }

    /// <summary>
    /// Builds loading info from the DTM type info (type id and root path), the manifest assembly,
    /// the function's class name and the DtmId parsed as a GUID. It asks the object loader for a
    /// proxy and stores it.
    /// </summary>
    private String CreateUiFunctionObject() {
      String message = String.Format(CultureInfo.InvariantCulture,
        DtmRuntimeFdt2Resources.Fdt2DtmUiContainerCreatingUserInterfaceObject, Function.FunctionId, uiManifest.AssemblyInfo.Name, uiFunctionInfo.ClassName);
      this.LogDtmEvent(LogEventTypeEnum.Trace, message);
      String dtmRootPath;
      try {
        // If the type info does not implement ITypeInfoProviderFdt2, or DtmId is not a GUID
        // string, the resulting exception is wrapped as a DTMException like any other load
        // failure.
        ITypeInfoProviderFdt2 provider = (ITypeInfoProviderFdt2)((IDtmContainer)dtmContainer).DtmDeviceTypeInfo;
        DtmObjectLoadingInfo loadingInfo = new DtmObjectLoadingInfo {
          DtmTypeId = provider.DtmTypeId,
          DtmRootPath = provider.DtmRootPath,
          DtmObjectRef = new DynamicClassReference(uiManifest.AssemblyInfo, uiFunctionInfo.ClassName),
          DtmSystemTag = new Guid(DtmId)
        };
        IDtmUiFunction createdUiFunction = base.IocContainer.Resolve<IObjectLoader>(true).CreateDtmUiFunctionProxy(loadingInfo);
        // The root path is read back from the loading info given to the loader and returned for
        // BeginInit.
        dtmRootPath = loadingInfo.DtmRootPath;
        SetDtmUiFunction(createdUiFunction);
      } catch (Exception ex) {
        String failedMessage = String.Format(CultureInfo.InvariantCulture,
          DtmRuntimeFdt2Resources.Fdt2DtmUiContainerCreatingUserInterfaceForFunctionFailed, uiFunctionInfo.FunctionId);
        throw new DTMException(this, ((IDtmContainer)dtmContainer).DtmId, failedMessage, ex);
      }
      message = String.Format(CultureInfo.InvariantCulture,
        DtmRuntimeFdt2Resources.Fdt2DtmUiContainerCreateCallingInitOnUserInterface, Function.FunctionId);
      this.LogDtmEvent(LogEventTypeEnum.Trace, message);
      return dtmRootPath;
    }

    /// <summary>
    /// Initializes synchronously: BeginInit is called without a callback, and the immediate EndInit
    /// waits for it to finish.
    /// </summary>
    private void InitializeUiFunction(String dtmRootPath) {
      Fdt.UserInfo user = InternalFactoryFdt2.CreateFdtUserInfo(this.UserInformation,
        ((IFrameProject)this.IocContainer.Resolve<IDtmRuntimeProject>(true)).ProjectName);
      IDtm element = dtmContainer.Dtm;
      Int32 traceLevel = this.Settings.GetSetting("MessageTraceLevel", 0);
      DtmUiFunction.TraceLevel = (Fdt.Frame.TraceEventType)traceLevel;
      try {
        Fdt.Dtm.Ui.IDtmUiFunction uiFunctionProxy = DtmUiFunction;
        IAsyncResult asr = uiFunctionProxy.BeginInit(dtmRootPath, uiFunctionInfo.FunctionId, uiFunctionInfo.InitData, element.ActiveType,
          element.DtmUiMessaging, user, dtmContainer.FrameCallback, new CloseMeRequestHandler(OnCloseMeRequest), InvokeId, dtmContainer.ShowIdentificationArea, null, null, null);
        uiFunctionProxy.EndInit(asr);
      } catch (Exception ex) {
        // A failed init disposes only the proxy; Initialize's catch then releases the container
        // reference as well.
        this.ReleaseUiFunction();
        String message = String.Format(CultureInfo.InvariantCulture,
          "Die Instanziierung der GUI für die Funktion '{0}' verursachte einen Laufzeitfehler.", uiFunctionInfo.FunctionId);
        throw new DTMException(this, ((IDtmContainer)dtmContainer).DtmId, message, ex);
      }
    }


    /// <summary>
    /// CloseHost decides whether everything is released, and Result decides the next state. For
    /// example, Closed with CloseHost true raises UiClosed, notifies the container, releases, moves
    /// to Closed and disposes; any other Result returns to UiCreated.
    /// </summary>
    private void OnCloseJobFinished(CloseJobResultFdt2 closeResult) {
      try {
        // The subclass hook runs first, and the finally makes the release and the state transition
        // happen even if the hook throws.
        OnCloseFinished(closeResult.CloseHost);
      } finally {
        if (closeResult.CloseHost) {
          RaiseUiClosed(closeResult.FunctionResult);
          if (dtmContainer != null) {
            dtmContainer.OnUiContainerClosed(this);
          }
          ReleaseContainer();
        }
        if (closeResult.Result == CloseJobResultFdt2.CloseResult.Closed) {
          ChangeState(DtmUiContainerFdt2.ContainerState.Closing, DtmUiContainerFdt2.ContainerState.Closed);
          Dispose();
        } else {
          ChangeState(DtmUiContainerFdt2.ContainerState.Closing, DtmUiContainerFdt2.ContainerState.UiCreated);
        }
      }
    }

    /// <summary>
    /// Once dtmContainer is null the reference holder is not disposed again here, but the proxy
    /// release runs on every call.
    /// </summary>
    private void ReleaseContainer() {
      if (dtmContainer != null) {
        referenceHolder.Dispose();
        dtmContainer = null;
      }
      ReleaseUiFunction();
    }

    private void ReleaseUiFunction() {
      // A proxy that is not IDisposable is only dropped.
      IDisposable disposable = DtmUiFunction as IDisposable;
      if (disposable != null) {
        disposable.Dispose();
      }
      SetDtmUiFunction(null);
    }

    /// <summary>
    /// Throws InvalidOperationException naming the required and the actual state, for example when
    /// Execute is called while Closing; the state is not changed.
    /// </summary>
    private void CheckState(DtmUiContainerFdt2.ContainerState expected) {
      lock(stateLock) {
        if (state != expected) {
          throw new InvalidOperationException(String.Format(CultureInfo.InvariantCulture,
            "Aufruf ist nur im Status '{0}' erlaubt. Status ist: {1}", new Object[] { expected, state }));
        }
      }
    }

    /// <summary>
    /// A compare-and-set under stateLock, so of two callers that expect the same state only the
    /// first moves on and the second throws.
    /// </summary>
    private void ChangeState(DtmUiContainerFdt2.ContainerState expected, DtmUiContainerFdt2.ContainerState next) {
      lock(stateLock) {
        if (state != expected) {
          throw new InvalidOperationException(String.Format(CultureInfo.InvariantCulture,
            "Aufruf ist nur im Status '{0}' erlaubt. Status ist: {1}", new Object[] { expected, state }));
        }
        state = next;
      }
    }

    /// <summary>
    /// Given to BeginInit as the handler the UI function calls to ask to be closed. Any exception
    /// from starting the close is discarded, so the UI function never sees it.
    /// </summary>
    private void OnCloseMeRequest() {
      try {
        StartAsyncClose();
      } catch {
      }
    }

    /// <summary>
    /// Runs the asynchronous close job with force set to false and reports its outcome to
    /// OnAsyncCloseFinished.
    /// </summary>
    private void StartAsyncClose() {
      DtmUiContainerAsyncCloseJobFdt2 job = new DtmUiContainerAsyncCloseJobFdt2(this);
      job.Start(false, new Action<CloseJobResultFdt2>(OnAsyncCloseFinished));
    }

    /// <summary>
    /// Closes the user interface without asking it (the user chose to force the close).
    /// </summary>
    private void ForceClose() {
      // Blocks until the synchronous job returns; its result is not inspected.
      new DtmUiContainerSyncCloseJobFdt2(this).Execute(true);
    }

    private void RaiseUiClosed(FunctionResult functionResult) {
      // Copying the delegate first means a handler removed between the null check and the call
      // cannot cause a null invocation.
      Action<Guid, FunctionResult> handler = UiClosed;
      if (handler != null) {
        handler(InvokeId, functionResult);
      }
    }

    private void LogDtmEvent(LogEventTypeEnum eventType, String message, params Object[] args) {
      // Needs dtmContainer, so logging works only before ReleaseContainer clears it.
      dtmContainer.LogDtmEvent(eventType, message, args);
    }

    private void OnAsyncCloseFinished(CloseJobResultFdt2 closeResult) {
      // Any result other than Closed prompts the user, but only when an environment GUI exists;
      // OpenWindowBlocked still prompts but with forcing disabled.
      if (closeResult.Result != CloseJobResultFdt2.CloseResult.Closed && environmentGui != null) {
        Boolean forceEnabled = closeResult.Result != CloseJobResultFdt2.CloseResult.OpenWindowBlocked;
        AskUserToForceCloseUi(forceEnabled);
      }
    }




    /// <summary>
    /// Transitions used: Init to Initializing to UiCreated, UiCreated to Closing, then Closing to
    /// Closed or back to UiCreated.
    /// </summary>
    private enum ContainerState {

      Init,


      Initializing,


      UiCreated,


      Closing,


      Closed,
    }
  }
}
