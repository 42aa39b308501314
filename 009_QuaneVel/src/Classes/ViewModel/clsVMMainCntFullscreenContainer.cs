/*
 * Hosts one child control full screen as the application's main content and decides what happens
 * when that child is closed. Close requests from the close command, the exit command, an action or
 * the child view model's close callback all reach CloseUI. CloseUI first lets the child's view
 * model veto, then either unloads an IQuaneVelWindow child or, for any other child, swaps straight
 * to the next main content and disposes itself. For an IQuaneVelWindow child the swap is deferred
 * to Wnd_UnloadEvent, which acts only on a successful unload. The exit flag set by the exit
 * command makes a successful close shut the main window instead of calling the close callback.
 */
using JALREFEN.Interfaces;
using TorneRo;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil5;
using System;
using System.Windows;
using System.Windows.Controls;
using QuaneVel.Controls;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMMainCntFullscreenContainer : clsVMMainCnt
    {

        #region private member
        private bool m_AllowBack = false;
        private bool m_AllowExit = false;
        /// <summary>
        /// The hosted control; its DataContext, its view model and its IQuaneVelWindow and
        /// IDisposable sides are all looked up from this field when closing and disposing.
        /// </summary>
        private UserControl m_ChildCtrl = null;
        /// <summary>
        /// Set only by the exit command for the length of one close attempt, and left true only
        /// once that close has succeeded.
        /// </summary>
        private bool m_ExitAppFlag = false;
        /// <summary>
        /// Becomes the application's main content through TorneRo.App.SetMainCnt once this
        /// container is closed.
        /// </summary>
        private ctrlMainCnt m_NextCtrl = null;
        private string m_Title = "";
        private bool m_WindowTitleBar = false;
        /// <summary>
        /// Kept in a field so the same delegate instance that was added to UnloadEvent can be
        /// removed again.
        /// </summary>
        private EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> m_WndUnloadDlgt = null;
        /// <summary>
        /// Called after a successful close unless the exit flag is set; may be null.
        /// </summary>
        private Action m_CloseCallback = null;
        #endregion

        /// <summary>
        /// A ctrlBaseUIChildContentWpf child gets CloseUI as its view model's close callback and
        /// supplies that view model's Caption. An IQuaneVelWindow child supplies its own Caption.
        /// For any other child the title stays empty.
        /// </summary>
        public clsVMMainCntFullscreenContainer(ctrlMainCnt nextctrl, UserControl childctrl,
            bool allowback, bool allowexit, bool windowtitlebar, Action closecallback, ctrlBaseUIWpfAdditionalButton additionalbuttonctrl = null)
            : base()
        {
            m_WndUnloadDlgt = new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs>(Wnd_UnloadEvent);
            m_AllowBack = allowback;
            m_AllowExit = allowexit;
            m_ChildCtrl = childctrl;
            m_NextCtrl = nextctrl;
            m_WindowTitleBar = windowtitlebar;
            m_CloseCallback = closecallback;

            CommandCloseUI = new PWUtil.WPF.Classes.General.clsCommand(CommandCloseUI_Action);
            CommandExitApp = new PWUtil.WPF.Classes.General.clsCommand(CommandExit_Action);

            AdditionalButtonCtrl  = additionalbuttonctrl;

            if (childctrl is ctrlBaseUIChildContentWpf)
            {
                clsVMUIChildContentBase vmbase = (childctrl as ctrlBaseUIChildContentWpf).ViewModel;
                vmbase.SetCloseUICallback(CloseUI);
                m_Title = vmbase.Caption;
            }
            else 	if (childctrl is IQuaneVelWindow)
            {
                m_Title = ((IQuaneVelWindow)childctrl).Caption;
            }

            IQuaneVelWindow wnd = m_ChildCtrl as IQuaneVelWindow;
            if (wnd != null)
            {
                // For an IQuaneVelWindow child, the switch to the next control happens in
                // Wnd_UnloadEvent, not in CloseUI.
                wnd.UnloadEvent += m_WndUnloadDlgt;
            }
        }

        public string Title
        {
            get
            {
                return m_Title;
            }
        }

        /// <summary>
        /// Without the title bar option the parent window is borderless; with it, the base class
        /// decides.
        /// </summary>
        public override WindowStyle ParentWindowStyle
        {
            get
            {
                if (m_WindowTitleBar)
                {
                    return base.ParentWindowStyle;
                }
                else
                {
                    return WindowStyle.None;
                }
            }
        }

        public ctrlBaseUIWpfAdditionalButton AdditionalButtonCtrl { get; private set; }

        public System.Windows.Controls.UserControl ChildCtrl
        {
            get
            {
                return m_ChildCtrl;
            }
        }

        public bool AllowBack
        {
            get
            {
                return m_AllowBack;
            }
        }

        public bool AllowExit
        {
            get
            {
                return m_AllowExit;
            }
        }

        public System.Windows.Input.ICommand CommandCloseUI { get; private set; }

        public System.Windows.Input.ICommand CommandExitApp { get; private set; }

        public bool ExitAppFlag
        {
            get
            {
                return m_ExitAppFlag;
            }
        }

        public override void HideMainCnt()
        {
            base.HideMainCnt();
        }

        public override void ShowMainCnt()
        {
            base.ShowMainCnt();
        }

        public void Action_CloseUI(PWUtil.WPF.Classes.Action.clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                CloseUI();
                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Returns true when the close went through. An IQuaneVelWindow child is unloaded by
        /// BeginUnload followed at once by the blocking EndUnload, and that result is returned; a
        /// null async result leaves it false. Any other child counts as closed at once.
        /// </summary>
        public bool CloseUI()
        {
            bool ret = false;
            bool dialogret = false;

            // dialogret is true when the view model's PrepareCloseUI returns false, which cancels
            // the close; a DataContext that is not a clsVMBaseUI never refuses.
            if (m_ChildCtrl.DataContext is clsVMBaseUI)
            {
                dialogret = !(m_ChildCtrl.DataContext as clsVMBaseUI).PrepareCloseUI();
            }

            if (!dialogret)
            {
                IQuaneVelWindow wnd = m_ChildCtrl as IQuaneVelWindow;
                if (wnd != null)
                {
                    IAsyncResult ar = wnd.BeginUnload(PWUtil5.clsGuid.GetGuid(false), null, null);
                    if (ar != null)
                    {
                        ret = wnd.EndUnload(ar);
                    }
                }
                else
                {
                    // For a plain child the next control is installed and this container disposed
                    // here, before the exit or callback step below.
                    ret = true;
                    (Application.Current as TorneRo.App).SetMainCnt(m_NextCtrl);
                    base.Dispose();
                }

                // When exiting, the main window is closed and the close callback is not called.
                if (ret)
                {
                    if (m_ExitAppFlag)
                    {
                        Application.Current.MainWindow.Close();
                    }
                    else if (m_CloseCallback != null)
                    {
                        m_CloseCallback();
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Disposes the child's view model first, then the child itself if it is IDisposable, then
        /// the additional button, and only then the base class.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            if (disposing)
            {
                ctrlBaseUIChildContentWpf csChild = m_ChildCtrl as ctrlBaseUIChildContentWpf;
                if (csChild != null && csChild.ViewModel != null)
                {
                    csChild.ViewModel.Dispose();
                }

                IDisposable disposeChild = m_ChildCtrl as IDisposable;
                if (disposeChild != null)
                {
                    disposeChild.Dispose();
                }

                if (AdditionalButtonCtrl != null)
                {
                    AdditionalButtonCtrl.Dispose();
                }

            }
            return base.Dispose(disposing);
        }

        private void CommandCloseUI_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                CloseUI();
                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandExit_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                // The flag has to be set before CloseUI runs so that a successful close shuts the
                // main window.
                m_ExitAppFlag = true;
                bool closed = false;
                // A veto through the child's unload throws out of CloseUI, so the reset runs in finally.
                try
                {
                    closed = CloseUI();
                }
                finally
                {
                    if (!closed)
                    {
                        m_ExitAppFlag = false;
                    }
                }
                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Runs when the child reports the end of an unload. A failed unload leaves the handler
        /// attached and the container in place, so a later close attempt is still handled here.
        /// </summary>
        private void Wnd_UnloadEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionBaseArgs e)
        {
            if (e.Success)
            {
                IQuaneVelWindow wnd = m_ChildCtrl as IQuaneVelWindow;
                if (wnd != null)
                {
                    // Detached before the swap so this container's delegate is no longer called
                    // once it has been disposed.
                    wnd.UnloadEvent -= m_WndUnloadDlgt;
                }

                (Application.Current as TorneRo.App).SetMainCnt(m_NextCtrl);
                base.Dispose();
            }
        }
    }
}
