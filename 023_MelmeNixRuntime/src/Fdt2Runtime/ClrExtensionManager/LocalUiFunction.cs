/*
 * Shows one DTM UI function inside a frame-provided host window. Create must run first to build
 * the window, then Show obtains the control from an object loader and hosts it, and Close releases
 * the window and asks that same loader to close the control. The control may be a WinForms
 * Control, a WPF UIElement or a raw window handle, and each is hosted by handle when the window
 * supports HWND hosting. Close requests from the frame are passed on as this instance's Id, a new
 * GUID per instance.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using Fdt.ClrExtension;
using Fdt.Dtm.Ui;
using Fdt.FrameComponent.Utilities.DtmUiHosting;
using MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    internal class LocalUiFunction
    {
        private readonly IUiHost _uiHost;
        private readonly IDtmUiFunction _dtmUiFunction;
        private readonly IUiStatusFacade _uiStatus;
        private IObjectLoader _objectLoader;
        /// <summary>
        /// Set by Create and called with Id when the frame UI asks to close; Create must run first
        /// or that call fails on null.
        /// </summary>
        private HostWindowCloseRequest _closeRequest;

        private HostWindow _hwndHost;

        public LocalUiFunction(IUiHost uiHost, IDtmUiFunction dtmUiFunction, IUiStatusFacade uiStatus)
        {
            _uiHost = uiHost;
            _dtmUiFunction = dtmUiFunction;
            _uiStatus = uiStatus;
            Id = new HostWindowReference(Guid.NewGuid());
        }

        public IUiHostWindow Window { get; private set; }

        public HostWindowReference Id { get; private set; }

        public void Create(HostWindowConfiguration configuration, HostWindowCloseRequest closeRequestHandler)
        {
            _closeRequest = closeRequestHandler;

            if (_dtmUiFunction is IDtmUiFunctionNonModal)
            {
                IDtmUiFunctionNonModal nonModal = _dtmUiFunction as IDtmUiFunctionNonModal;

                IStandardActions standardActions = null;
                IApplicationSpecificActions applicationSpecificActions = null;

                try
                {
                    // If either action getter throws, the exception is swallowed and null is
                    // passed for any action not yet read.
                    standardActions = nonModal.StandardActions;
                    applicationSpecificActions = nonModal.CustomActions;
                }
                catch
                {
                    // Ignore explicitly actions if the method has not been implemented. Now the default will be used.
                }

                // Only non-modal functions get the status facade and actions; others get a window
                // with all three left null.
                Window = _uiHost.CreateWindow(configuration, _uiStatus, standardActions, applicationSpecificActions);
            }
            else
            {
                Window = _uiHost.CreateWindow(configuration, null, null, null);
            }
            Window.UiControlLoaded += HandleUiControlLoaded;
            Window.UiCloseRequest += HandleCloseRequestByFrameUi;
        }

        public void Show(IObjectLoader objectLoader)
        {
            // Stored so Close can ask the same loader to close the control.
            _objectLoader = objectLoader;
            var uiControl = _objectLoader.CreateDtmUiFunctionControl(_dtmUiFunction);

            if (uiControl is Control)
            {
                // HWND hosting is used only when the window implements IUiHostWindow2 and reports
                // support; otherwise the typed host for WinForms or WPF is used.
                if (Window is IUiHostWindow2 && ((IUiHostWindow2)Window).SupportsHwndHosting)
                {
                    ((IUiHostWindow2)Window).HostHwnd(((Control)uiControl).Handle);
                }
                else
                {
                    Window.HostWinFormsControl((Control)uiControl);
                }
            }
            else if (uiControl is UIElement)
            {
                if (Window is IUiHostWindow2 && ((IUiHostWindow2)Window).SupportsHwndHosting)
                {
                    // A WPF element must first be wrapped in an HWND source so its handle can be
                    // hosted.
                    var dtmUiControlHosting = WpfHost.WrapDtmUiControl(uiControl, GetType().Name);
                    ((IUiHostWindow2)Window).HostHwnd(dtmUiControlHosting.HwndSourceHandle);
                }
                else
                {
                    Window.HostWpfControl((UIElement)uiControl);
                }
            }
            else if (uiControl is IntPtr)
            {
                // A control of any type other than the three checked here is not hosted at all.
                if (Window is IUiHostWindow2 && ((IUiHostWindow2)Window).SupportsHwndHosting)
                {
                    ((IUiHostWindow2)Window).HostHwnd((IntPtr)uiControl);
                }
                else
                {
                    // Without HWND hosting, a raw handle is wrapped in a HostWindow so it can be
                    // placed as a WPF control; Close disposes it.
                    _hwndHost = new HostWindow((IntPtr)uiControl);
                    Window.HostWpfControl(_hwndHost);
                }
            }
        }

        public void RequestFocus()
        {
            Window.RequestFocus();
        }

        public void Close()
        {
            // Handlers are detached before the forced close so that closing does not trigger them
            // again.
            Window.UiControlLoaded -= HandleUiControlLoaded;
            Window.UiCloseRequest -= HandleCloseRequestByFrameUi;
            Window.ForceClose();
            Window = null;
            if (null != _hwndHost)
            {
                _hwndHost.Dispose();
                _hwndHost = null;
            }
            // Requires Show to have run, since _objectLoader is assigned only there.
            _objectLoader.CloseDtmUiFunctionControl(_dtmUiFunction);
        }

        private void HandleUiControlLoaded()
        {
            IDtmUiControlFunction uiControlFunction = _dtmUiFunction as IDtmUiControlFunction;
            if (null != uiControlFunction)
            {
                uiControlFunction.ControlLoaded();
            }
        }

        private void HandleCloseRequestByFrameUi()
        {
            _closeRequest(Id);
        }
    }
}
