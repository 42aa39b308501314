using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.ActiveXHosts;
using MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions
{
  using global::Fdt.ClrExtension;
  using global::Fdt.Dtm.Ui;
  using global::Fdt.FrameComponent.Utilities;
  using global::Interop.NativeUtilities;
  using MelmeNix.Runtime.ComponentImplementation.Utilities;
  using MelmeNix.Runtime.ComponentInterfaces;
  using MelmeNix.Runtime.Exceptions;
  using MelmeNix.Runtime.Fdt1Runtime.Project;

  /// <summary>
  /// This is a container for a DTM ActiveX control.
  /// </summary>
  internal sealed class DtmActiveXContainer : DtmGuiContainerBase, IEnvironmentWindowCallback
  {
    private readonly bool _isDtmActiveX;

    private readonly IFdt1SurrogateController _surrogateController;

    private readonly bool _noInitialize;

    private object _activeXControl;

    private IActiveXHost _activeXHost;

    private IFdtUiWrapper _fdtUiWrapper;

    private IEnvironmentWindow _environmentWindow;

    private IFdtChannel _channel;

    private bool _prepareToReleaseAlreadyCalled;


    /// <summary>
    /// Initializes a new instance of the <see cref="DtmActiveXContainer"/> class for a DtmActiveX.
    /// </summary>
    /// <param name="callback">The container of the DTM.</param>
    /// <param name="dtmObject">The COM object of the DTM.</param>
    /// <param name="dtmDeviceTypeInfo">The type info object.</param>
    /// <param name="timeout">The time-out.</param>
    /// <param name="noInitialize">When set to <c>true</c> [no initialize].</param>
    /// <param name="optionalInvokeId">The optional invoke identifier.</param>
    /// <param name="dtmChannel">The channel to access the DTM or <c>null</c>.</param>
    public DtmActiveXContainer(DtmFunctions callback, IDtm dtmObject, TypeInfoProvider dtmDeviceTypeInfo, int timeout, bool noInitialize, string optionalInvokeId, IFdtChannel dtmChannel = null)
        : base(callback, dtmObject, dtmDeviceTypeInfo, timeout)
    {
      _channel = dtmChannel;
      // A missing channel means the UI belongs to the DTM itself; with a channel it is a channel
      // UI, and that choice later selects the wrapper type.
      _isDtmActiveX = (_channel == null);

      _noInitialize = noInitialize;
      _surrogateController = callback.SurrogateController;

      // With no initialization the caller's invoke identifier is reused, since the control is
      // never given a fresh one through Init.
      InvokeId = _noInitialize ? optionalInvokeId : Guid.NewGuid().ToString();
    }

    /// <summary>
    /// Matches Close so the close request can be started with BeginInvoke on a thread-pool thread.
    /// </summary>
    private delegate void CloseMethodInvoker(bool forced, bool callPrepareToRelease);

    public bool HasActiveXControl
    {
      get { return _activeXControl != null; }
    }

    public IUiStatusFacade UiStatus
    {
      get { return null; }
    }

    public IStandardActions StandardActions
    {
      get { return null; }
    }

    public IApplicationSpecificActions CustomActions
    {
      get { return null; }
    }

    /// <summary>
    /// Sends a close request to the DTM ActiveX. No prior calling of IDtmActiveXControl.PrepareToRelease().
    /// </summary>
    /// <param name="forced">if set to <c>true</c> no exception will be thrown in case of fatal errors.</param>
    public void CloseRequest(bool forced)
    {
      // Despite the summary, this overload asks the control to prepare for release and waits for
      // its confirmation.
      Close(forced, true);
    }

    public void CloseRequest(bool forced, bool callPrepareToRelease)
    {
      // In protected mode a Control-based UI is driven from the main thread, so closing
      // synchronously here would block the messages the close depends on.
      if (IsAsynchronousInvocationNeeded(_activeXControl))
      {
        CloseMethodInvoker methodInvoker = Close;

        // Invoke the close request asynchronously to have the possibility to keep the
        // message loop running in the main thread.
        methodInvoker.BeginInvoke(forced, callPrepareToRelease, null, null);

        // The caller gets no result or exception from the asynchronous close; failures stay on the
        // worker thread.
        return;
      }

      Close(forced, callPrepareToRelease);
    }

    public void StartActiveXControl(string progId, string functionCall, IEnvironmentWindow environmentWindow, bool sizable)
    {
      LogEvent(LogEventTypeEnum.info, string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMActiveXContainer003, progId));
      _environmentWindow = environmentWindow;

      // If the calling thread is not the one owning the environment window, we need to perform further actions in the window's thread. 
      Control environmentControl = environmentWindow as Control;
      if (environmentControl != null && environmentControl.InvokeRequired)
      {
        // Invoke blocks until the start has finished on the window's thread, so exceptions from
        // initialization still reach this caller.
        environmentControl.Invoke(new Action(() => InternalStartActiveXControl(progId, functionCall, sizable)));
        return;
      }

      // Call the internal methods directly, if the environment window is owned by the current thread.
      InternalStartActiveXControl(progId, functionCall, sizable);
    }

    public void ShowModal()
    {
      IEnvironmentDialog dialog = _environmentWindow as IEnvironmentDialog;

      if (dialog == null)
      {
        return;
      }

      // The asynchronous dialog variant is preferred, so this thread can keep pumping messages
      // while the dialog is open.
      IEnvironmentDialog2 dialog2 = _environmentWindow as IEnvironmentDialog2;
      if (dialog2 != null)
      {
        using (ManualResetEvent waitForModalDialogClosedEvent = new ManualResetEvent(false))
        {
          dialog2.ShowModalAsync(() => waitForModalDialogClosedEvent.Set());

          // Polling every millisecond with message handling keeps COM calls into this thread
          // served while the modal dialog runs.
          while (!waitForModalDialogClosedEvent.WaitOne(1))
          {
            MelmeNix.Runtime.ComponentImplementation.Utilities.Utility.HandleWindowsMessages();
          }

          waitForModalDialogClosedEvent.Close();
        }
      }
      else
      {
        dialog.ShowModal();
      }

      // Releases the reference obtained by the cast; when the window supports neither dialog
      // interface it is not released here.
      ComObjectHelper.ReleaseComObject(dialog);
    }

    public bool OnDtmCloseRequest()
    {
      IEnvironmentWindow3 env3 = _environmentWindow as IEnvironmentWindow3;
      // Windows without the third interface never veto, so the DTM close request is accepted.
      return env3 == null || env3.OnDtmCloseRequest();
    }

    protected override void ReleaseResources()
    {
      // Teardown is posted to the synchronization context when one is registered, so window and
      // COM objects are handled on its thread; otherwise it runs inline on the caller's thread.
      Action action = CloseWindowAndReleaseResources;
      ISynchronizationContext synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
      if (synchronizationContext != null)
      {
        synchronizationContext.Post(action);
      }
      else
      {
        action();
      }
    }

    protected void CloseWindowAndReleaseResources()
    {
      // The host goes first, then the control, then the environment window, so the control is
      // released before the window that contains it.
      if (_activeXHost != null)
      {
        _activeXHost.Dispose();
        _activeXHost = null;
      }

      if (_activeXControl != null)
      {
        ComObjectHelper.ReleaseComObject(_activeXControl);
        _activeXControl = null;
        // The wrapper holds the same control, so it is dropped together with it.
        _fdtUiWrapper = null;

        LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMActiveXContainer001);
      }

      if (_environmentWindow != null)
      {
        LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMActiveXContainer002);

        // ReSharper disable EmptyGeneralCatchClause
        try
        {
          _environmentWindow.CloseWindow();
        }
        catch (Exception e)
        {
          // The window seems to be already closed, log this just as a warning.
          LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMActiveXContainer015);
          LogEvent(LogEventTypeEnum.exception, e.Message, e);
        }
        finally
        {
          // The window reference is released and cleared even when CloseWindow throws, so a second
          // call does nothing.
          ComObjectHelper.ReleaseComObject(_environmentWindow);
          _environmentWindow = null;
        }
        // ReSharper restore EmptyGeneralCatchClause
      }

      _channel = null;
    }

    protected override void Dispose(bool dispose)
    {
      // The lock and the disposed check make repeated or concurrent Dispose calls run the base
      // teardown only once.
      lock (this)
      {
        if (IsDisposed)
        {
          return;
        }

        base.Dispose(dispose);
      }
    }

    public override void RequestFocus()
    {
      ISynchronizationContext synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
      // Focus changes touch the window, so they run directly on the context's thread, or when no
      // context is registered, and are posted otherwise.
      if (synchronizationContext == null || synchronizationContext.HasAccess)
      {
        FocusHostWindow();
      }
      else
      {
        synchronizationContext.Post(FocusHostWindow);
      }
    }

    private void FocusHostWindow()
    {
      if (_environmentWindow != null)
      {
        _environmentWindow.RequestFocus();
      }
    }

    private void InternalStartActiveXControl(string progId, string functionCall, bool sizable)
    {
      // Order matters: the wrapper needs the loaded control, and Init needs the wrapper.
      AddActiveXControl(progId, sizable);

      CreateFdtUiWrapper();

      if (!_noInitialize)
      {
        InitializeActiveX(functionCall);
      }

      // Notify the parent that the DTM UI was opened. This is only relevant when the GUI was requested via IFdt1.OpenModal.
      DtmContainer.OnDtmUiOpened(InvokeId);
    }

    private void AddActiveXControl(string progId, bool sizable)
    {
      ActiveXHostFactory factory = new ActiveXHostFactory(this);
      _activeXHost = factory.CreateActiveXHost(DtmId, _environmentWindow, _surrogateController);
      _activeXControl = _activeXHost.LoadActiveXControl(progId, sizable);
    }

    private void CreateFdtUiWrapper()
    {
      FdtUiWrapperFactory factory = new FdtUiWrapperFactory(this);

      // A DTM UI gets a type-manager wrapper; a channel UI gets a channel wrapper chosen by the
      // interfaces the control implements.
      _fdtUiWrapper =
        _isDtmActiveX ?
        factory.CreateTypeManagerUiWrapper(DtmContainer, _activeXControl) :
        factory.CreateChannelUiWrapper(DtmId, _channel, _activeXControl);
    }

    private void InitializeActiveX(string functionCall)
    {
      // Init() is executed in main thread, may pump messages
      DTMException exception = InvokeOnActiveX<DTMException>(() => _fdtUiWrapper.Init(InvokeId, functionCall));
      // The wrapper reports Init failure as a returned exception, which is rethrown here on the
      // calling thread.
      if (exception != null)
      {
        throw exception;
      }
    }

    private T InvokeOnActiveX<T>(Func<T> action)
    {
      bool invokeInMainThread = IsAsynchronousInvocationNeeded(_activeXControl);

      if (!invokeInMainThread)
      {
        return action();
      }

      // A timeout of -1 waits without limit while messages keep being processed.
      return DynamicWaitEvent.InvokeWithMessageLoop<T>(action, -1);
    }

    private bool IsAsynchronousInvocationNeeded(object activeXControl)
    {
      ISessionManager sessionManager = SessionManager;

      if (sessionManager == null)
      {
        return false;
      }

      if (!sessionManager.ProtectedMode)
      {
        return false;
      }

      // Only Control-based UIs in protected mode need the main-thread path; with no session
      // manager the call is always direct.
      return activeXControl is Control;
    }

    private void Close(bool forced, bool callPrepareToRelease)
    {
      // A second close after teardown, or before a control was loaded, does nothing.
      if (_activeXControl == null || IsDisposed)
      {
        return;
      }

      if (_prepareToReleaseAlreadyCalled)
      {
        // Once the control has accepted PrepareToRelease it is not asked again; the close only
        // removes this container from the list.
        callPrepareToRelease = false;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMActiveXContainer012);

      if (callPrepareToRelease)
      {
        // Prepare the wait event of the DtmContainerBase class. This is waiting for
        // an IDtmActiveXControlCallback.Close invocation.
        MakeWaitHandle();

        // Request to close the DTM GUI here (Modal dialog or Modeless window).
        bool prepareToReleaseResult = _fdtUiWrapper.PrepareToRelease();
        // Only a true result is remembered, so a refused request is asked again on the next close.
        _prepareToReleaseAlreadyCalled = prepareToReleaseResult;

        if (!prepareToReleaseResult)
        {
          // Throw an exception if the DTM ActiveX control returns false within its PrepareToRelease function.
          if (!forced)
          {
            throw new DTMActiveXDisposeException(this, DtmId, DTMContainerResources.DTMActiveXContainer016);
          }

          // The FDT specification says: FDT may decide to destroy the DTM user interface anyway.
          LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMActiveXContainer015);
        }

        // When forced, waiting happens even after a refusal, and a timeout only logs instead of
        // throwing.
        WaitForEnd(forced);
      }

      // When PrepareToRelease was called, removal from the list is left to the close notification
      // or to a forced timeout.
      if (!callPrepareToRelease)
      {
        DtmContainer.RemoveUserInterfaceContainerFromList(this);
      }
    }
  }
}
