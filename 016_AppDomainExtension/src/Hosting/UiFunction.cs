/*
 * Pairs a DTM UI function proxy with a window from the local UI host and with the object loader of
 * the domain that created the proxy. Create must run before Show or Close: it builds the window
 * and subscribes to its events. Non-modal functions also get their standard and custom actions
 * wrapped for the window. Show creates the remote child window and hosts it in a HostWindow, and
 * Close unsubscribes and force-closes. A close request from the frame is passed to the caller's
 * handler with this instance's Id.
 */
using System;
using Fdt.ClrExtension;
using Fdt.Dtm.Ui;
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Proxy;
using AppDomainExtension.ObjectLoader;

namespace AppDomainExtension.Hosting
{
    internal class UiFunction
    {
        private readonly IAppDomainObjectLoader _appDomainObjectLoader;
        private readonly IUiHost _uiHost;
        private readonly IDtmUiFunction _dtmUiFunction;
        private HostWindowCloseRequest _closeRequest;

        public UiFunction(IAppDomainObjectLoader appDomainObjectLoader, IUiHost uiHost, IDtmUiFunction dtmUiFunction)
        {
            _appDomainObjectLoader = appDomainObjectLoader;
            _uiHost = uiHost;
            _dtmUiFunction = dtmUiFunction;
            // A new Guid per instance, which the manager uses to find this host window again.
            Id = new HostWindowReference(Guid.NewGuid());
        }

        public IUiHostWindow Window { get; private set; }
        public HostWindowReference Id { get; private set; }

        public void Create(HostWindowConfiguration configuration, HostWindowCloseRequest closeRequestHandler, IUiStatusFacade uiStatus)
        {
            _closeRequest = closeRequestHandler;
            if (_dtmUiFunction is IDtmUiFunctionNonModal)
            {
                var dtmUiFunctionNonModal = (IDtmUiFunctionNonModal)_dtmUiFunction;
                IStandardActions standardActions = null;
                IApplicationSpecificActions applicationSpecificActions = null;
                // Any failure while fetching or casting the actions is swallowed. The window is
                // then created with whatever was obtained, possibly nulls.
                try
                {
                    standardActions = new StandardActionsLifetimeWrapper((StandardActionsProxy) dtmUiFunctionNonModal.StandardActions);
                    var actions = dtmUiFunctionNonModal.CustomActions;
                    if (actions != null)
                    {
                        applicationSpecificActions = new ApplicationSpecificActionsLifetimeWrapper((ApplicationSpecificActionsProxy) actions);
                    }
                }
                catch
                {
                }
                Window = _uiHost.CreateWindow(configuration, uiStatus, standardActions, applicationSpecificActions);
            }
            else
            {
                Window = _uiHost.CreateWindow(configuration, null, null, null);
            }

            Window.UiControlLoaded += HandleUiControlLoaded;
            Window.UiCloseRequest += HandleCloseRequestByFrameUi;

        }

        /// <summary>
        /// The UI function must be a control function and a DtmUiControlFunctionProxy, and Create
        /// must already have run. Returns the handle of the child window created in the remote
        /// domain.
        /// </summary>
        public IntPtr Show()
        {
            var dtmUiControlFunction = _dtmUiFunction as IDtmUiControlFunction;
            if (dtmUiControlFunction == null)
            {
                throw new ApplicationException("The UI Function should be a control function here.");
            }
            if (Window == null)
            {
                throw new ApplicationException("The Window has not been created yet.");
            }

            var function = _dtmUiFunction as DtmUiControlFunctionProxy;
            if (function == null)
            {
                throw new ApplicationException("The UI Function should be a proxy here.");
            }

            var marshaller = (IDtmUiControlFunctionRemoteable)function.WrappedMarshaller;
            var hwndRemoteChild = _appDomainObjectLoader.CreateClientWindow(marshaller);
            var hostWindow = new HostWindow(hwndRemoteChild);
            Window.HostWpfControl(hostWindow);
            return hwndRemoteChild;
        }

        /// <summary>
        /// Event handlers are removed before the forced close, so no events reach this instance
        /// during shutdown.
        /// </summary>
        public void Close()
        {
            Window.UiControlLoaded -= HandleUiControlLoaded;
            Window.UiCloseRequest -= HandleCloseRequestByFrameUi;
            Window.ForceClose();
        }

        private void HandleUiControlLoaded()
        {
            var dtmUiControlFunction = _dtmUiFunction as IDtmUiControlFunction;
            if (dtmUiControlFunction != null)
            {
                dtmUiControlFunction.ControlLoaded();
            }
        }

        /// <summary>
        /// Reports this host window's reference to the handler stored by Create.
        /// </summary>
        private void HandleCloseRequestByFrameUi()
        {
            _closeRequest(Id);
        }
    }
}
