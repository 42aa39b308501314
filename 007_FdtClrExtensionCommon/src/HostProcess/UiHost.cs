/*
 * Creates hosted windows and groups them under one HostForm for each DTM system tag. CreateWindow
 * runs on the UI context: it reuses or creates the form for the tag, assigns an integer key and
 * registers a modal or modeless window whose closed callback is UiHostWindowClosed. That callback
 * unregisters the window, then force-closes and forgets the form once it has no tabs and no owned
 * windows. A user close of a form becomes a close request to each window registered under the same
 * tag.
 */
using Fdt.Dtm.Ui;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace Fdt.ClrExtension.Common.HostProcess
{
    class UiHost : IUiHost
    {
        public UiHost()
        {
            _hostForms = new Dictionary<Guid, HostForm>();
            _hostWindows = new Dictionary<int, UiHostWindow>();
        }

        public IUiHostWindow CreateWindow(HostWindowConfiguration configuration, IUiStatusFacade uiStatus, IStandardActions standardActions, IApplicationSpecificActions customActions)
        {
            return App.SynchronizationContext.Send(
                () =>
                {
                    // One form per tag, so windows that share a DtmSystemTag share a form and its
                    // tabs.
                    var hostForm = _hostForms.ContainsKey(configuration.DtmSystemTag) ?
                                _hostForms[configuration.DtmSystemTag] :
                                CreateHostForm(configuration.DtmSystemTag, configuration.SystemGuiLabel);

                    // Keys start at 0 and grow by one per window, so a closed window's key is not
                    // handed out again.
                    var key = _lastKey++;
                    
                    var hostWindow = configuration.IsModal ? 
                                (UiHostWindow)new ModalUiHostWindow(hostForm, configuration, key, UiHostWindowClosed) : 
                                new ModelessUiHostWindow(hostForm, configuration, key, UiHostWindowClosed, uiStatus, standardActions, customActions);

                    _hostWindows.Add(key, hostWindow);

                    return hostWindow;
                });
        }

        private HostForm CreateHostForm(Guid dtmSystemTag, string systemGuiLabel)
        {
            var hostForm = new HostForm();

            try
            {
                hostForm.DtmSystemTag = dtmSystemTag;
                // A null or empty label falls back to the resource template formatted with the
                // tag.
                hostForm.Text = string.IsNullOrEmpty(systemGuiLabel) ?
                                string.Format(CultureInfo.InvariantCulture, Resources.HostFormTextTemplate, dtmSystemTag) :
                                systemGuiLabel;

                hostForm.CloseAllRequested += HandleHostFormCloseAllRequested;
                _hostForms.Add(dtmSystemTag, hostForm);

                // The local is cleared before Show, so the finally block disposes the form only if
                // setup failed earlier; after that the form belongs to _hostForms.
                var result = hostForm;
                hostForm = null;

                result.Show();

                return result;
            }
            finally
            {
                if (hostForm != null)
                {
                    hostForm.Dispose();
                }
            }
        }

        private void HandleHostFormCloseAllRequested(Object sender, EventArgs e)
        {
            var hostForm = (HostForm)sender;
            var systemTag = hostForm.DtmSystemTag;
            // Windows of other forms are left alone. Each matching window decides through its own
            // UiCloseRequest handlers whether it actually closes.
            var windows = _hostWindows.Where(it => it.Value.WindowConfiguration.DtmSystemTag == systemTag);

            foreach (var window in windows)
            {
                window.Value.InvokeUiCloseRequest();
            }
        }

        /// <summary>
        /// Called from a window's OnClosed, after that window has removed its tab or released its
        /// owned-window count.
        /// </summary>
        private void UiHostWindowClosed(int key)
        {
            var uiHostWindow = _hostWindows[key];
            var hostForm = _hostForms[uiHostWindow.WindowConfiguration.DtmSystemTag];

            _hostWindows.Remove(key);
            CloseHostFormIfEmpty(hostForm);
        }

        private void CloseHostFormIfEmpty(HostForm hostForm)
        {
            // Both counts must be zero, so a form whose only content is an open modal dialog stays
            // open.
            if (!hostForm.HasTabs && !hostForm.HasOwnedWindows)
            {
                hostForm.ForceClose();
                // Unhooking and removal come after ForceClose, so a later CreateWindow for this
                // tag builds a new form.
                hostForm.CloseAllRequested -= HandleHostFormCloseAllRequested;
                _hostForms.Remove(hostForm.DtmSystemTag);
            }
        }

        private readonly Dictionary<Guid, HostForm> _hostForms;
        private readonly Dictionary<int, UiHostWindow> _hostWindows;
        private int _lastKey;
    }
}
