/*
 * Drives one DTM user interface shown in a frame window. Create asks the IUiHost for a window and
 * hooks its events. Show has the surrogate create the native client window and places it in that
 * window. Close unhooks the events and forces the window shut. Each instance carries a fresh
 * HostWindowReference as Id, which is what the close handler receives when the frame asks to
 * close.
 */
namespace Fdt.ClrExtension.Common.Proxy
{
    using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies;
    using Fdt.Dtm.Ui;
    using System;
    using System.Runtime.InteropServices;
    using System.Windows;
    using System.Windows.Controls;

    internal class UiFunction
    {
        private readonly SurrogateProcess _surrogateProcess;
        private readonly IUiHost _uiHost;
        private readonly IDtmUiFunction _dtmUiFunction;
        private readonly IUiStatusFacade _uiStatus;

        /// <summary>
        /// Set by Create and invoked with Id from HandleCloseRequestByFrameUi.
        /// </summary>
        private HostWindowCloseRequest _closeRequest;

        public UiFunction(
            SurrogateProcess surrogateProcess, 
            IUiHost uiHost, 
            IDtmUiFunction dtmUiFunction, 
            IUiStatusFacade uiStatus)
        {
            _surrogateProcess = surrogateProcess;
            _uiHost = uiHost;
            _dtmUiFunction = dtmUiFunction;
            _uiStatus = uiStatus;

            Id = new HostWindowReference(Guid.NewGuid());
        }

        public IUiHostWindow Window
        {
            get;
            private set;
        }

        public HostWindowReference Id
        {
            get;
            private set;
        }

        /// <summary>
        /// Only non-modal UI functions get the status facade and the action sets; any other UI
        /// function gets a bare window.
        /// </summary>
        public void Create(HostWindowConfiguration configuration, HostWindowCloseRequest closeRequestHandler)
        {
            _closeRequest = closeRequestHandler;

            if (_dtmUiFunction is IDtmUiFunctionNonModal)
            {
                IDtmUiFunctionNonModal dtmUiFunctionNonModal = _dtmUiFunction as IDtmUiFunctionNonModal;
                IStandardActions standardActions = null;
                IApplicationSpecificActions applicationSpecificActions = null;
                // A failure while reading either action property is swallowed. That property and
                // any not yet read stay null, and the window is still created.
                try
                {
                    standardActions = dtmUiFunctionNonModal.StandardActions;
                    applicationSpecificActions = dtmUiFunctionNonModal.CustomActions;
                }
                catch
                {
                }
                Window = _uiHost.CreateWindow(configuration, _uiStatus, standardActions, applicationSpecificActions);
            }
            else
            {
                Window = _uiHost.CreateWindow(configuration, null, null, null);
            }

            // Attached after Window is assigned; Close detaches the same two handlers.
            Window.UiControlLoaded += HandleUiControlLoaded;
            Window.UiCloseRequest += HandleCloseRequestByFrameUi;
        }

        /// <summary>
        /// Requires Create to have run and the UI function to be a surrogate proxy; otherwise it
        /// throws ApplicationException.
        /// </summary>
        public void Show()
        {
            RemoteProxyBase dtmUiFunctionRemoteProxy = _dtmUiFunction as RemoteProxyBase;

            if (dtmUiFunctionRemoteProxy == null)
            {
                throw new ApplicationException("The UI Function should be a Remote Proxy here.");
            }

            if (Window == null)
            {
                throw new ApplicationException("The Window has not been created yet.");
            }

            // Create the client window in the surrogate appdomain
            IntPtr clientHwnd = _surrogateProcess.CreateClientWindow(dtmUiFunctionRemoteProxy.ObjectReference);

            // Check if we can parent the HWND directly
            var hostWindow2 = Window as IUiHostWindow2;
            // Hosts that support HWND hosting parent the handle directly; others receive it
            // wrapped in a HostWindow WPF control.
            if (hostWindow2 != null && hostWindow2.SupportsHwndHosting)
            {
                hostWindow2.HostHwnd(clientHwnd);
            }
            else
            {
                // If we can't, host the HWND in the WPF HostWindow
                HostWindow clientWindow = new HostWindow(clientHwnd);
                Window.HostWpfControl(clientWindow);
            }
        }

        /// <summary>
        /// Detaches the handlers before ForceClose so the forced close does not reach
        /// HandleCloseRequestByFrameUi. Throws if Create never ran, since Window is then null.
        /// </summary>
        public void Close()
        {
            Window.UiControlLoaded -= HandleUiControlLoaded;
            Window.UiCloseRequest -= HandleCloseRequestByFrameUi;

            Window.ForceClose();
        }

        /// <summary>
        /// Only UI functions implementing IDtmUiControlFunction are told that the control has
        /// loaded.
        /// </summary>
        private void HandleUiControlLoaded()
        {
            IDtmUiControlFunction dtmUiControlFunction = _dtmUiFunction as IDtmUiControlFunction;

            if (dtmUiControlFunction != null)
            {
                dtmUiControlFunction.ControlLoaded();
            }
        }

        private void HandleCloseRequestByFrameUi()
        {
            _closeRequest(this.Id);
        }
    }
}
