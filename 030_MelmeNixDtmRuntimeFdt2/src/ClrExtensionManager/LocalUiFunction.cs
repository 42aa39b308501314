/*
 * Hosts one DTM UI function in a host window. The expected order is Create, then Show, then Close:
 * Create builds the window and subscribes to its events, Show obtains the control from an object
 * loader and embeds it, and Close detaches and releases everything. Close reads both the window
 * and the loader, so it needs both earlier calls.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using Fdt.ClrExtension;
using Fdt.Dtm.Ui;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.DtmUiHosting;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    internal class LocalUiFunction
    {
        private readonly IUiHost _uiHost;
        private readonly IDtmUiFunction _uiFunction;
        private readonly IUiStatusFacade _uiStatusFacade;

        /// <summary>
        /// Invoked with Id when the window asks to close; closing itself is left to that delegate's
        /// owner.
        /// </summary>
        private HostWindowCloseRequest _hostWindowCloseRequest;
        // (IDisposable, not HostWindow, so that the class loads where WPF is missing (Mono))
        private IDisposable _wpfAdapter;

        private IObjectLoader _objectLoader;
        private IUiHostWindow _uiHostWindow;
        private HostWindowReference _hostWindowReference;

        public LocalUiFunction(IUiHost uiHost, IDtmUiFunction uiFunction, IUiStatusFacade uiStatusFacade)
        {
            _uiHost = uiHost;
            _uiFunction = uiFunction;
            _uiStatusFacade = uiStatusFacade;
            // Each instance gets a new Guid-based reference, which HandleUiCloseRequest passes
            // when it asks for the window to close.
            SetHostWindowReference(new HostWindowReference(Guid.NewGuid()));
        }

        public IUiHostWindow Window => _uiHostWindow;

        private void SetHostwindow(IUiHostWindow uiHostWindow)
        {
            _uiHostWindow = uiHostWindow;
        }

        public HostWindowReference Id => _hostWindowReference;

        private void SetHostWindowReference(HostWindowReference hostWindowReference)
        {
            _hostWindowReference = hostWindowReference;
        }

        /// <summary>
        /// Only non-modal functions give the window a status facade and action sets; a modal
        /// function gets a bare window.
        /// </summary>
        public void Create(HostWindowConfiguration hostWindowConfiguration, HostWindowCloseRequest hostWindowCloseRequest)
        {
            _hostWindowCloseRequest = hostWindowCloseRequest;
            if (_uiFunction is IDtmUiFunctionNonModal)
            {
                var nonModalUiFunction = _uiFunction as IDtmUiFunctionNonModal;
                IStandardActions standardActions = null;
                IApplicationSpecificActions customActions = null;

                try
                {
                    // Any exception while reading the actions is swallowed, so the window is still
                    // created; an action that could not be read stays null.
                    standardActions = nonModalUiFunction.StandardActions;
                    customActions = nonModalUiFunction.CustomActions;
                }
                catch
                {
                }

                SetHostwindow(_uiHost.CreateWindow(hostWindowConfiguration, _uiStatusFacade, standardActions, customActions));
            }
            else
            {
                SetHostwindow(_uiHost.CreateWindow(hostWindowConfiguration, null, null, null));
            }

            // The window is stored before these subscriptions, and Close removes them.
            Window.UiControlLoaded += HandleUiControlLoaded;
            Window.UiCloseRequest += HandleUiCloseRequest;
        }

        /// <summary>
        /// The loader is kept because Close must return the control to the same loader.
        /// </summary>
        public void Show(IObjectLoader objectLoader)
        {
            _objectLoader = objectLoader;

            var uiControl = _objectLoader.CreateDtmUiFunctionControl(_uiFunction);
            // A WinForms control is hosted through its window handle when the window supports
            // handle hosting, and as a WinForms control otherwise; every other kind of control
            // goes to ShowWpfControl.
            if (uiControl is Control)
            {
                if ((Window is IUiHostWindow2) && (Window as IUiHostWindow2).SupportsHwndHosting)
                {
                    (Window as IUiHostWindow2).HostHwnd((uiControl as Control).Handle);
                }
                else
                {
                    Window.HostWinFormsControl(uiControl as Control);
                }
            }
            else
            {
                ShowWpfControl(uiControl);
            }
        }

        // (The WPF and window handle part of Show in a method of its own, so that Show can be compiled where WPF
        // is missing (Mono); the lines are Show's)
        private void ShowWpfControl(object uiControl)
        {
            // A UIElement is wrapped by WpfHost to obtain a handle, or hosted directly. A raw
            // IntPtr handle is hosted as is, or wrapped in a HostWindow adapter that Close
            // disposes. A control of any other type is not hosted.
            if (uiControl is UIElement)
            {
                if ((Window is IUiHostWindow2) && (Window as IUiHostWindow2).SupportsHwndHosting)
                {
                    var wpfHost = WpfHost.WrapDtmUiControl(uiControl, this.GetType().Name);
                    (Window as IUiHostWindow2).HostHwnd(wpfHost.HwndSourceHandle);
                }
                else
                {
                    Window.HostWpfControl(uiControl as UIElement);
                }
            }
            else if (uiControl is IntPtr)
            {
                if ((Window is IUiHostWindow2) && (Window as IUiHostWindow2).SupportsHwndHosting)
                {
                    (Window as IUiHostWindow2).HostHwnd((IntPtr)uiControl);
                }
                else
                {
                    var wpfAdapter = new HostWindow((IntPtr)uiControl);
                    _wpfAdapter = wpfAdapter;
                    Window.HostWpfControl(wpfAdapter);
                }
            }
        }

        public void RequestFocus()
        {
            Window.RequestFocus();
        }

        /// <summary>
        /// Events are removed before ForceClose, so the close request cannot re-enter
        /// HandleUiCloseRequest. The loader is told last, after the window and adapter are gone.
        /// </summary>
        public void Close()
        {
            Window.UiControlLoaded -= HandleUiControlLoaded;
            Window.UiCloseRequest -= HandleUiCloseRequest;
            Window.ForceClose();

            SetHostwindow(null);

            if (_wpfAdapter != null)
            {
                _wpfAdapter.Dispose();
                _wpfAdapter = null;
            }

            _objectLoader.CloseDtmUiFunctionControl(_uiFunction);
        }

        /// <summary>
        /// Forwards the load notification only to functions that implement IDtmUiControlFunction.
        /// </summary>
        private void HandleUiControlLoaded()
        {
            var autoLoadUiControl = _uiFunction as IDtmUiControlFunction;
            if (autoLoadUiControl != null)
            {
                autoLoadUiControl.ControlLoaded();
            }
        }

        private void HandleUiCloseRequest()
        {
            _hostWindowCloseRequest(Id);
        }
    }
}
