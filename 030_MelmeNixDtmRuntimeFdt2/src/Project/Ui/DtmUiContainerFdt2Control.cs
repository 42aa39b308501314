/*
 * Shows a UI function as a window in the host environment. ExecuteFunction picks modal or
 * non-modal presentation from the show flag, or from the proxy's type when the flag is null. All
 * window work goes through the synchronization context: non-modal shows are always posted, while
 * modal shows run directly when the caller has access and are otherwise posted. ShowUi creates the
 * host window through IUiHost, attaches a status facade to non-modal UIs, and handles a refusal by
 * the frame by setting a flag and asking the container to close the UI. Closing the host window
 * runs a synchronous close job, and a close that asks to close the host closes the local window
 * through the context.
 */
using System;
using System.Threading;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager;
using MelmeNix.DtmRuntime.Fdt2.Project.Actions;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui {
  internal class DtmUiContainerFdt2Control : DtmUiContainerFdt2 {

    /// <summary>
    /// Keeps the container even after the base has released its own reference, so the show and
    /// close paths here can still reach it.
    /// </summary>
    private readonly IDtmContainerFdt2 container;

    private readonly IEnvironmentGui environmentGui;

    /// <summary>
    /// Resolved as required in the constructor; every show, focus and close step goes through it.
    /// </summary>
    private readonly ISynchronizationContext synchronizationContext;

    /// <summary>
    /// Created only for non-modal shows, and disposed on refusal or in Dispose.
    /// </summary>
    private UiStatusFacade uiStatusFacade;

    /// <summary>
    /// Set when ShowUi creates the window and cleared by OnClose; focus requests use it only when
    /// it is not null.
    /// </summary>
    private LocalUiFunction localUiFunction;

    internal DtmUiContainerFdt2Control(IBaseAspects aspects, IDtmContainerFdt2 dtmContainer,
      IEnvironmentGui environmentGui, DtmUiManifest uiManifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction) : base(aspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction) {
      container = dtmContainer;
      this.environmentGui = environmentGui;
      synchronizationContext = base.IocContainer.Resolve<ISynchronizationContext>(true);
    }

    internal void Show() {
      // Non-modal shows are always posted and return at once; modal shows run inline when the
      // caller has access, and are otherwise posted without waiting.
      if (DtmUiFunction is IDtmUiFunctionNonModal) {
        this.PostShowAction(delegate() {
          this.ShowUi(false);
        });
      } else if (DtmUiFunction is IDtmUiFunctionModal) {
        if (synchronizationContext.HasAccess) {
          ShowUi(true);
        } else {
          this.PostShowAction(delegate() {
            this.ShowUi(true);
          });
        }
      } else {
        throw new NotSupportedException("UI handler instance is not of type IDtmUiFunctionModal or IDtmUiFunctionNonModal");
      }
    }

    internal void ShowNonModal() {
      if (!(DtmUiFunction is IDtmUiFunctionNonModal)) {
        throw new FdtInvalidValueException("Die anzuzeigende Funktion muss vom Typ IDtmUiFunctionNonModal sein.");
      }
      this.PostShowAction(delegate() {
        this.ShowUi(false);
      });
    }

    /// <summary>
    /// A failure inside the posted action marks the GUI open as failed on the container and is
    /// rethrown on the context thread, not to the caller.
    /// </summary>
    private void PostShowAction(Action showAction) {
      synchronizationContext.Post(delegate() {
        try {
          showAction();
        } catch (Exception) {
          container.OnGuiOpenFailed(this);
          throw;
        }
      });
    }

    /// <summary>
    /// Blocks the calling thread until the posted action has run. Failures only notify the
    /// container and are not rethrown, and the finally always releases the wait.
    /// </summary>
    private void PostShowActionAndWait(Action showAction) {
      ManualResetEvent mre = new ManualResetEvent(false);
      synchronizationContext.Post(delegate() {
        try {
          showAction();
        } catch (Exception) {
          container.OnGuiOpenFailed(this);
        } finally {
          mre.Set();
        }
      });
      mre.WaitOne();
    }

    internal void ShowModal() {
      if (!(DtmUiFunction is IDtmUiFunctionModal)) {
        throw new FdtInvalidValueException(
          "Die anzuzeigende Funktion muss vom Typ IDtmUiFunctionModal sein.");
      }
      // Modal shows are waited for even when they are posted, unlike the modal branch of Show.
      if (synchronizationContext.HasAccess) {
        ShowUi(true);
      } else {
        PostShowActionAndWait(delegate() {
          this.ShowUi(true);
        });
      }
    }

    internal void RequestFocus() {
      if (synchronizationContext.HasAccess) {
        RequestFocusCore();
      } else {
        // If ShowUi failed or was refused, localUiFunction is null and the request is ignored.
        synchronizationContext.Post(RequestFocusCore);
      }
    }

    /// <summary>
    /// Disposes the base first, then the facade; setting the facade to null makes a repeated
    /// Dispose skip it.
    /// </summary>
    protected override void Dispose(Boolean disposing) {
      base.Dispose(disposing);
      if (disposing && uiStatusFacade != null) {
        uiStatusFacade.Dispose();
        uiStatusFacade = null;
      }
    }

    /// <summary>
    /// true maps to ShowModal, false to ShowNonModal, and null to Show, which chooses by the
    /// proxy's type.
    /// </summary>
    protected override void ExecuteFunction(bool? show) {
      if (show.HasValue) {
        if (show.Value) {
          ShowModal();
        } else {
          ShowNonModal();
        }
      } else {
        Show();
      }
    }

    protected override void OnCloseFinished(Boolean closeHost) {
      if (closeHost) {
        // OnClose runs through the context's Send, and only when the close result asks to close
        // the host.
        synchronizationContext.Send(OnClose);
      }
    }

    private void RequestFocusCore() {
      if (localUiFunction != null) {
        localUiFunction.RequestFocus();
      }
    }

    private void ShowUi(Boolean isModal) {
      // The window configuration carries the function, the container's tag as label, its system
      // tag and the modal flag.
      HostWindowConfiguration configuration = new HostWindowConfiguration {
        UiFunction = Function,
        SystemGuiLabel = container.DtmTag,
        DtmSystemTag = ((IDtmLifeTime)container).SystemTag,
        IsModal = isModal
      };
      if (!isModal) {
        // Only non-modal UIs get a new status facade here.
        uiStatusFacade = new UiStatusFacade(container, DtmUiFunction as Fdt.Dtm.Ui.IDtmUiFunctionNonModal);
      }
      IUiHost uIHost = base.IocContainer.Resolve<IUiHost>(true);
      try {
        localUiFunction = new LocalUiFunction(uIHost, DtmUiFunction, uiStatusFacade);
        // When the host window asks to close, OnHostWindowCloseRequest is called, which runs the
        // close job.
        localUiFunction.Create(configuration, new HostWindowCloseRequest(OnHostWindowCloseRequest));
        IObjectLoader objectLoader = base.IocContainer.Resolve<IObjectLoader>(true);
        localUiFunction.Show(objectLoader);
      } catch (FrameRefuseOpenWindowException) {
        base.LogEvent(LogEventTypeEnum.Warning, "Das Öffnen der Benutzeroberfläche ist durch das Framework abgelehnt worden.");
        if (uiStatusFacade != null) {
          uiStatusFacade.Dispose();
        }
        IsFrameRefuseToOpen = true;
        container.CloseUiOnFrameRefuseOpenWindow(InvokeId);
        return;
      }
      ((IDtmContainer)container).OnDtmUiOpened(GuidConverter.GuidToString(InvokeId));
    }


    private void OnClose()
    {
      if (localUiFunction != null)
      {
        localUiFunction.Close();
        localUiFunction = null;
      }
    }

    /// <summary>
    /// Exceptions from the close are discarded, so this host window callback does not throw.
    /// </summary>
    private void OnHostWindowCloseRequest(Fdt.ClrExtension.HostWindowReference hostWindow) {
      try {
        CloseFromHostWindow();
      } catch {
      }
    }

    private void CloseFromHostWindow() {
      DtmUiContainerSyncCloseJobFdt2 job = new DtmUiContainerSyncCloseJobFdt2(this);
      CloseJobResultFdt2 result = job.Execute(false);
      // Same rule as the asynchronous path: any result other than Closed prompts the user, with
      // forcing disabled for OpenWindowBlocked.
      if (result.Result != CloseJobResultFdt2.CloseResult.Closed && environmentGui != null) {
        Boolean forceEnabled = result.Result != CloseJobResultFdt2.CloseResult.OpenWindowBlocked;
        this.AskUserToForceCloseUi(forceEnabled);
      }
    }


  }
}
