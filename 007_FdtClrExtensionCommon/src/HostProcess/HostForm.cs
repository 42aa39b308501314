/*
 * A top-level form that shows hosted UI pages as tabs and counts the modal windows it owns, so
 * that its owner can tell when it is empty. The form can only become visible while it has at least
 * one tab. Closing works as a small state machine: the first user close is cancelled and turned
 * into a CloseAllRequested event posted through App.SynchronizationContext, later user closes are
 * cancelled while that request is pending, and only ForceClose lets the form actually close.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Fdt.ClrExtension.Common.HostProcess
{
    public partial class HostForm : Form
    {
        public HostForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Raised asynchronously, from the posted InvokeCloseAllRequested, after the first user
        /// attempt to close the form.
        /// </summary>
        public event EventHandler CloseAllRequested;

        public bool HasTabs
        {
            get { return tabControl.TabPages.Count > 0; }
        }

        public Guid DtmSystemTag { get; set; }

        public bool HasOwnedWindows
        {
            get { return _ownedWindows > 0; }
        }

        /// <summary>
        /// Returns the new count. HasOwnedWindows is only accurate if each AddOwnedWindow is
        /// matched by exactly one RemoveOwnedWindow.
        /// </summary>
        public long AddOwnedWindow()
        {
            return ++_ownedWindows;
        }

        public void AddTab(HostTabPage tabPage)
        {
            if (tabPage == null)
            {
                throw new ArgumentNullException("tabPage");
            }
            
            // Only the first tab sizes the control and the form; later tabs take whatever size the
            // form already has.
            bool initializeTabControl = tabControl.TabCount == 0;

            if (initializeTabControl)
            {
                // Initialize the tab control - this requires a workaround to set correct size.
                tabControl.Dock = DockStyle.None;
                // This is the workaround named above: a throwaway page is added and removed before
                // ItemSize is read, and the height read next is used as the header height.
                var dummyTabPage = new TabPage(tabPage.Text);
                tabControl.TabPages.Add(dummyTabPage);
                tabControl.TabPages.Clear();

                var tabHeight = tabControl.ItemSize.Height;
                // For example, a 400x300 page with 20-pixel headers gives a tab control client
                // area of 400x320.
                tabControl.ClientSize = new System.Drawing.Size(tabPage.Size.Width, tabPage.Height + tabHeight);
            }

            tabControl.TabPages.Add(tabPage);
            tabControl.SelectedTab = tabPage;

            // Fill docking is restored only after the form has been sized, so the form takes the
            // tab control's size instead of the control stretching to the designer's 590x368.
            if (initializeTabControl)
            {
                ClientSize = tabControl.Size;
                tabControl.Dock = DockStyle.Fill;
            }

            // This goes through SetVisibleCore, which now passes true because a tab exists.
            Visible = true;
        }

        public void ForceClose()
        {
            // The state is set before Close, so OnClosing lets this close go through.
            _closingState = ClosingState.CloseForced;
            Close();
        }

        public long RemoveOwnedWindow()
        {
            return --_ownedWindows;
        }

        public void RemoveTab(HostTabPage tabPage)
        {
            tabControl.TabPages.Remove(tabPage);
        }

        
        protected override void OnClosing(CancelEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            switch (_closingState)
            {
                case ClosingState.None:
                    {
                        e.Cancel = true;
                        _closingState = ClosingState.CloseRequested;
                        // Posting means the handlers run after this cancelled close has returned,
                        // not from inside OnClosing.
                        App.SynchronizationContext.Post(InvokeCloseAllRequested);
                        break;
                    }

                case ClosingState.CloseForced:
                    {
                        e.Cancel = false;
                        break;
                    }

                // Closing is already in progress
                case ClosingState.CloseRequested:
                    {
                        e.Cancel = true;
                        break;
                    }
            }
        }

        /// <summary>
        /// Keeps the form hidden while it has no tabs, even when Show is called, as CreateHostForm
        /// does.
        /// </summary>
        protected override void SetVisibleCore(bool value)
        {
            base.SetVisibleCore(HasTabs && value);
        }

        private void InvokeCloseAllRequested()
        {
            if (CloseAllRequested != null)
            {
                CloseAllRequested(this, EventArgs.Empty);
            }
        }

        private enum ClosingState
        {
            None,
            CloseRequested,
            CloseForced
        }

        private ClosingState _closingState;
        private long _ownedWindows;
    }
}
