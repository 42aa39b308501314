using System;
using System.Globalization;
using System.Threading;
using System.Windows;
using Fdt.ClrExtension;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Utilities;
using System.Windows.Forms;
using IFdt2Environment = MelmeNix.Runtime.Callbacks.IEnvironment;
using IEnvironmentWindow2 = MelmeNix.Runtime.Callbacks.IEnvironmentDtmUiHostAsync;
using IEnvironmentDialog2 = MelmeNix.Runtime.Callbacks.IEnvironmentDialogAsync;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui
{
#if OLDER_COPY // older copy, 030 builds Project/Ui/LocalUiHost.cs
    internal class LocalUiHost : IUiHost
    {
        public LocalUiHost(IFdt2Environment environment)
        {
            Environment = environment;
        }

        public IFdt2Environment Environment { get; private set; }

        public IUiHostWindow CreateWindow(HostWindowConfiguration configuration, IUiStatusFacade uiStatus, IStandardActions standardActions, IApplicationSpecificActions customActions)
        {
            if (configuration == null)
            {
                throw new ArgumentNullException("configuration");
            }

            LocalUiHostWindow window = new LocalUiHostWindow(uiStatus, standardActions, customActions);

            UiFunction function = configuration.UiFunction;
            string caption = function.Label;
            // A label equal to the application id, ignoring case, is passed to the host as a
            // device name.
            bool isDeviceName = function.ApplicationId.HasValue && string.Compare(caption, function.ApplicationId.ToString(), true, CultureInfo.InvariantCulture) == 0;

            if (configuration.IsModal)
            {
                // Modal hosts are opened as dialogs; a null result means the host declined.
                IEnvironmentDialog environmentDialog = Environment.EnvironmentGui.OpenDialog(GuidConverter.GuidToString(configuration.DtmSystemTag), caption, isDeviceName, true, window);
                if (environmentDialog == null)
                {
                    throw new FrameRefuseOpenWindowException();
                }

                window.Setup(environmentDialog);
            }
            else
            {
                // Non-modal windows are keyed by the system tag and the function id.
                IEnvironmentWindow environmentWindow = Environment.EnvironmentGui.OpenWindow(GuidConverter.GuidToString(configuration.DtmSystemTag), caption, function.FunctionId.ToString(CultureInfo.InvariantCulture), false, false, isDeviceName, true, window);
                if (environmentWindow == null)
                {
                    throw new FrameRefuseOpenWindowException();
                }

                window.Setup(environmentWindow);
            }

            return window;
        }
    }
#endif

    internal class LocalUiHostWindow : IUiHostWindow2, IUiHostWindow, IEnvironmentWindowCallback
    {
        private IEnvironmentWindow _environmentWindow;
        
        public event UiControlLoadedEventHandler UiControlLoaded;

        public event UiCloseRequestEventHandler UiCloseRequest;

        public LocalUiHostWindow(IUiStatusFacade uiStatus, IStandardActions standardActions, IApplicationSpecificActions customActions)
        {
            UiStatus = uiStatus;
            StandardActions = standardActions;
            CustomActions = customActions;
        }

        public void Initialize(IEnvironmentWindow environmentWindow)
        {
            _environmentWindow = environmentWindow;
        }

        /// <summary>
        /// For dialogs, ShowModal blocks until the dialog closes, so the loaded event is raised
        /// before the dialog is shown.
        /// </summary>
        public void HostWinFormsControl(Control userControl)
        {
            _environmentWindow.AddWinFormsControl(userControl);
            
            // HACK to force windows hanlde creation/host window show
            IntPtr handler = userControl.Handle;

            InvokeUiControlLoaded();

            if (_environmentWindow is IEnvironmentDialog)
            {
                IEnvironmentDialog environmentDialog = (IEnvironmentDialog)_environmentWindow;
                environmentDialog.ShowModal();
            }
        }

        public void HostWpfControl(UIElement userControl)
        {
            _environmentWindow.AddWPFControl(userControl);
            // Focus handling is set up before the layout pass and before the loaded event.
            CrossProcessWindowFocusHandler.HandleFocus(userControl);
            userControl.UpdateLayout();

            InvokeUiControlLoaded();

            if (_environmentWindow is IEnvironmentDialog)
            {
                IEnvironmentDialog environmentDialog = (IEnvironmentDialog)_environmentWindow;
                environmentDialog.ShowModal();
            }
        }

        public void ForceClose()
        {
            if (_environmentWindow != null)
            {
                _environmentWindow.CloseWindow();
            }

            _environmentWindow = null;
            UiStatus = null;
            StandardActions = null;
            CustomActions = null;
        }

        public IntPtr Win32Handle
        {
            // Always zero; the actual window belongs to the environment host.
            get { return IntPtr.Zero; }
        }

        public void RequestFocus()
        {
            if (_environmentWindow != null)
            {
                _environmentWindow.RequestFocus();
            }
        }

        public bool SupportsHwndHosting
        {
            get
            {
                if (_environmentWindow == null)
                {
                    return false;
                }

                // Only IEnvironmentWindow2 can add an HWND; HostHwnd quietly skips the add
                // otherwise.
                return (_environmentWindow as IEnvironmentWindow2) != null;
            }
        }

        public void HostHwnd(IntPtr hwnd)
        {
            IEnvironmentWindow2 environmentWindow = _environmentWindow as IEnvironmentWindow2;
            if (environmentWindow != null)
            {
                environmentWindow.AddHwnd(hwnd);
            }

            InvokeUiControlLoaded();

            if (_environmentWindow is IEnvironmentDialog2)
            {
                // Polls every 1 ms and pumps messages while waiting, so the calling thread stays
                // responsive until the async dialog reports that it closed.
                using (ManualResetEvent waitForModalDialogClosedEvent = new ManualResetEvent(false))
                {
                    Action closedCallback = () => waitForModalDialogClosedEvent.Set();
                    IEnvironmentDialog2 environmentDialog = (IEnvironmentDialog2)_environmentWindow;
                    environmentDialog.ShowModalAsync(closedCallback);

                    while (!waitForModalDialogClosedEvent.WaitOne(1))
                    {
                        Utility.HandleWindowsMessages();
                    }

                    // The using block already disposes the event; this Close comes just before
                    // that.
                    waitForModalDialogClosedEvent.Close();
                }
            }
            else if (_environmentWindow is IEnvironmentDialog)
            {
                IEnvironmentDialog environmentDialog = (IEnvironmentDialog)_environmentWindow;
                environmentDialog.ShowModal();
            }
        }

        public void CloseRequest(bool forced, bool callPrepareToRelease)
        {
            InvokeUiCloseRequest();
        }

        public IUiStatusFacade UiStatus { get; private set; }

        public IStandardActions StandardActions { get; private set; }

        public IApplicationSpecificActions CustomActions { get; private set; }

        void IEnvironmentWindowCallback.CloseRequest(bool forced)
        {
            InvokeUiCloseRequest();
        }

        private void InvokeUiControlLoaded()
        {
            UiControlLoadedEventHandler handler = UiControlLoaded;
            if (handler != null)
            {
                handler();
            }
        }

        private void InvokeUiCloseRequest()
        {
            UiCloseRequestEventHandler handler = UiCloseRequest;
            if (handler != null)
            {
                handler();
            }
        }
    }
}
