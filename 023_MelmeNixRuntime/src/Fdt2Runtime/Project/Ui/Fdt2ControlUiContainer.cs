/*
 * Shows a control UiFunction of a DTM container in a host window created through the resolved
 * IUiHost, with window work marshalled onto the resolved synchronization context. ExecuteFunction
 * picks the mode: a null preference lets the UiFunction's interfaces decide, while an explicit
 * modal or non-modal request is checked against them first. Show(bool) builds the window
 * configuration, creates a status facade for non-modal windows and reports the opened UI to the
 * container; if the frame refuses the window, the UI is closed through the container instead. The
 * host reference is shared by Show, FocusHostWindow and CloseHostWindow. A title-bar close runs a
 * synchronous close job that may ask the user to force the close.
 */
using System;
using System.Threading;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Fdt2Runtime.Project.Actions;
using MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager;

namespace MelmeNix.Runtime.Fdt2Runtime.Project.Ui
{
    /// <summary>
    /// Representation of a UiFunction container for the DTM container. Management of a control UiFunction.
    /// </summary>
    internal class Fdt2ControlUiContainer : Fdt2UiContainer
    {
        private readonly Fdt2DtmContainer _dtmContainer;
        private readonly IEnvironmentGui _environmentGui;

        /// <summary>
        /// Created in Show(bool) for non-modal windows and disposed on explicit disposal or when
        /// the frame refuses the window.
        /// </summary>
        private UiStatusFacade _uiStatus;

        /// <summary>
        /// Holds the local UiFunction host or is null.
        /// </summary>
        private LocalUiFunction _localUiFunctionHost;
        
        internal Fdt2ControlUiContainer(
            BaseAspects baseAspects,
            Fdt2DtmContainer dtmContainer, 
            IEnvironmentGui environmentGui, 
            DtmUiManifest uiManifest, 
            UiFunctionInfo uiFunctionInfo, 
            UiFunction uiFunction)
            : base(baseAspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction)
        {
            this._dtmContainer = dtmContainer;
            this._environmentGui = environmentGui;
        }

        /// <summary>
        /// Non-modal UIs are posted even when the caller already has access. Modal UIs run directly
        /// when the caller has access and are posted otherwise, without waiting. A UiFunction
        /// implementing both interfaces is shown non-modal because that check comes first.
        /// </summary>
        internal void Show()
        {
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();

            if (this.DtmUiFunction is IDtmUiFunctionNonModal)
            {
                synchronizationContext.Post<bool>(Show, false);
            }
            else if (this.DtmUiFunction is IDtmUiFunctionModal)
            {
                if (synchronizationContext.HasAccess)
                {
                    this.Show(true);
                }
                else
                {
                    synchronizationContext.Post(() => this.Show(true));
                }
            }
            else
            {
                throw new NotSupportedException("The DTM UI does not support modal or non-modal interface.");
            }
        }

        /// <summary>
        /// Posts the show and returns without waiting for the window.
        /// </summary>
        internal void ShowNonModal()
        {
            if(this.DtmUiFunction as IDtmUiFunctionNonModal == null)
                throw new FdtInvalidValueException("The DTM UI does not support non-modal mode.");

            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
			synchronizationContext.Post<bool>(Show, false);
        }

        /// <summary>
        /// Unlike Show(), this blocks the calling thread until the posted modal show has run. The
        /// finally sets the event even if Show throws, but that exception is not passed back to
        /// this caller.
        /// </summary>
        internal void ShowModal()
        {
            if (this.DtmUiFunction as IDtmUiFunctionModal == null)
                throw new FdtInvalidValueException("The DTM UI does not support modal mode.");

            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            if (synchronizationContext.HasAccess)
            {
                this.Show(true);
            }
            else
            {
                var autoResetEvent = new AutoResetEvent(false);
                synchronizationContext.Post(
                    () =>
                    {
                        try
                        {
                            this.Show(true);
                        }
                        finally
                        {
                            autoResetEvent.Set();
                        }
                    }
                );
                autoResetEvent.WaitOne();
            }
        }

        /// <summary>
        /// Runs directly when the caller has access to the context and is posted otherwise.
        /// </summary>
        internal void RequestFocus()
        {
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            if (synchronizationContext.HasAccess)
            {
                FocusHostWindow();
            }
            else
            {
                synchronizationContext.Post(FocusHostWindow);
            }
        }

        /// <summary>
        /// The status facade is released only on explicit disposal, after the base class has been
        /// disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            if (disposing && _uiStatus != null)
            {
                _uiStatus.Dispose();
                _uiStatus = null;
            }
        }

        /// <summary>
        /// A null modal means no preference. True or false forces that mode and throws
        /// FdtInvalidValueException when the UiFunction lacks the matching interface.
        /// </summary>
        protected override void ExecuteFunction(bool? modal)
        {
            if (modal != null)
            {
                if (modal.Value)
                    ShowModal();
                else
                    ShowNonModal();
            }
            else
            {
                Show();
            }
        }

        /// <summary>
        /// When closeHost is false, the host window is left as it is. Send is used here, unlike the
        /// Post calls elsewhere.
        /// </summary>
        protected override void OnCloseFinished(bool closeHost)
        {
            if (closeHost)
            {
                var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
                synchronizationContext.Send(CloseHostWindow);
            }
        }

        //this method is in dispatcher thread, so no synchronization context necessary
        private void FocusHostWindow()
        {
            // Ignored before Show has created the host or after it has been closed.
            if (_localUiFunctionHost != null)
            {
                _localUiFunctionHost.RequestFocus();
            }
        }

        //this method is in dispatcher thread, so no synchronization context necessary
        private void Show(bool modal)
        {
            // The window is labelled with the container's DTM tag and system tag, and IsModal
            // carries the requested mode.
            var hostWindowConfiguration = new HostWindowConfiguration
            {
                UiFunction = this.Function,
                SystemGuiLabel = this._dtmContainer.DtmTag,
                DtmSystemTag = this._dtmContainer.SystemTag,
                IsModal = modal
            };

            // Modal shows create no facade and pass the current _uiStatus to the host unchanged.
            if (!modal)
			{
				_uiStatus = new UiStatusFacade(this._dtmContainer, this.DtmUiFunction as IDtmUiFunctionNonModal);
			}

            IUiHost uiHost = IocContainer.Resolve<IUiHost>();

            try
            {
                // HostWindowCloseRequestHandler is registered as the close-button callback when
                // the host is created.
                this._localUiFunctionHost = new LocalUiFunction(uiHost, this.DtmUiFunction, this._uiStatus);
                this._localUiFunctionHost.Create(hostWindowConfiguration, HostWindowCloseRequestHandler);

                var objectLoader = IocContainer.Resolve<IObjectLoader>();
                this._localUiFunctionHost.Show(objectLoader);
            }
            catch (FrameRefuseOpenWindowException)
            {
                // clean up and quit
                this.LogEvent(LogEventTypeEnum.warning, "Frame refused to open DTM UI");
                // After a refusal, the container closes the UI by its invoke id, and the return
                // skips the OnDtmUiOpened notification. Other exceptions propagate to the caller.
                if (_uiStatus != null) _uiStatus.Dispose();
                this._dtmContainer.CloseUiOnFrameRefuseOpenWindow(InvokeId);
                return;
            }

            // The invoke id is converted to its string form for the container's notification.
            this._dtmContainer.OnDtmUiOpened(GuidConverter.GuidToString(this.InvokeId));
        }

        // Close and dispose the host window.
        //this method is in dispatcher thread, so no synchronization context necessary
        private void CloseHostWindow()
        {
            // Clearing the reference turns later focus and close requests into no-ops.
            if (this._localUiFunctionHost != null)
            {
                this._localUiFunctionHost.Close();
                this._localUiFunctionHost = null;
            }
        }

        /// <summary>
        /// Callback called by the FDT frame when the local UiFunction was closed using the close button
        /// in the title bar of the window.
        /// </summary>
        /// <param name="hostwindowreference">handle to the hostWindow, therefore no more need to log argument </param>
        private void HostWindowCloseRequestHandler(HostWindowReference hostwindowreference)
        {
            // Every exception from the close is swallowed, so none reaches the frame's callback.
            try
            {
                this.TypicalCloseUiSync();
            }
            catch
            {
            }
        }

        private void TypicalCloseUiSync()
        {
            Fdt2UiContainerSyncCloseJob closeContainerJob = new Fdt2UiContainerSyncCloseJob(this);
            Fdt2CloseJobResult closeJobResult = closeContainerJob.Execute(returnAfterTimeout: false);

            //Check whether the job didn't succeed.
            if (closeJobResult.Result != Fdt2CloseJobResult.CloseResult.Closed && this._environmentGui != null)
            {
                // The cancel option is hidden only when the UI itself canceled the close; any
                // other result that is not Closed shows it. There is no prompt when there is no
                // environment GUI.
                bool showCancelOption = !(closeJobResult.Result == Fdt2CloseJobResult.CloseResult.CanceledByUi);
                AskUserToForceCloseUi(showCancelOption);
            }
        }
    }
}
