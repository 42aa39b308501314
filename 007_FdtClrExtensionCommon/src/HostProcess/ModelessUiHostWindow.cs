/*
 * Hosts a UI control as a tab page in the parent HostForm, together with action and status areas
 * built from the interfaces passed in. HostControlImpl runs synchronously on the UI context
 * through Send, so the tab exists and UiControlLoaded has fired by the time it returns. ForceClose
 * removes the tab, releases the hosted UI and reports closure.
 */
using Fdt.Dtm.Ui;
using System;
using System.Windows.Forms;

namespace Fdt.ClrExtension.Common.HostProcess
{
    class ModelessUiHostWindow : UiHostWindow
    {
        public ModelessUiHostWindow(HostForm parent, HostWindowConfiguration hostWindowConfiguration, int id, Action<int> closed, IUiStatusFacade uiStatus, IStandardActions standardActions, IApplicationSpecificActions customActions)
            : base(parent, hostWindowConfiguration, id, closed)
        {
            _uiStatus = uiStatus;
            _standardActions = standardActions;
            _customActions = customActions;
        }

        protected override void ForceClose()
        {
            // The tab must be removed before OnClosed, because UiHost's closed callback checks
            // HasTabs to decide whether to close the parent form.
            Parent.RemoveTab(_hostTabPage);
            _hostTabPage.ReleaseDtmUi();

            OnClosed();
        }

        protected override IntPtr GetWin32Handle()
        {
            if (_hostTabPage != null)
            {
                return _hostTabPage.Handle;
            }

            // Stays zero until HostControlImpl has run.
            return System.IntPtr.Zero;
        }

        protected override void HostControlImpl(Object control)
        {
            // Send blocks until the page has been added, so the page handle is available as soon
            // as hosting returns.
            App.SynchronizationContext.Send(
                () =>
                {
                    _hostTabPage = new HostTabPage();

                    Control winFormsControl = GetWinFormsControl(control);

                    _hostTabPage.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    _hostTabPage.Text = GetTitle();
                    _hostTabPage.SetDtmUi(winFormsControl);
                    _hostTabPage.InitializeActionArea(_standardActions, _customActions);
                    _hostTabPage.InitializeStatusArea(_uiStatus);

                    // AddTab also sizes the parent form on its first tab and makes the form
                    // visible.
                    Parent.AddTab(_hostTabPage);

                    InvokeUiControlLoaded();
                });
        }

        private readonly IUiStatusFacade _uiStatus;
        private readonly IStandardActions _standardActions;
        private readonly IApplicationSpecificActions _customActions;
        private HostTabPage _hostTabPage;
    }
}
