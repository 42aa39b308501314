/*
 * Runs a list of async action providers one after another behind a dialog window. It shows the
 * current action's message text and closes the window when the list ends, when an action fails to
 * start, or when a StartAction call follows a cancel. StartAction advances a shared index under a
 * lock, moves the event subscriptions from the previous item to the next one and starts it. The
 * following StartAction call comes from ActionStateChanged once the current item reports Done. The
 * cancel command asks for confirmation, cancels the running item and sets a flag that makes a
 * later StartAction close the window with DialogResult false.
 */
using QuaneVel.Classes.Data;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Input;
using TorneRo;
using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.TextEdit;
using PWUtil.WPF.Interfaces;
using PWUtil.WPF.Windows;
using PWUtil5;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMAsyncAction : clsVMBaseUI
    {
        //--------------------------------------------------------------------------------
        #region VIEWMODEL INTERNAL VARIABLES
        //--------------------------------------------------------------------------------


        private bool m_Cancel = false;

        /// <summary>
        /// Dialog closed by CloseUI. Its DialogResult tells whether the run ended without a cancel.
        /// </summary>
        private Window m_Wnd = null;

        List<clsAsyncActionItem> m_AsyncActionList = new List<clsAsyncActionItem>();

        /// <summary>
        /// Is -1 before the first StartAction, which moves it to 0. A value equal to the list count
        /// means every item has been started.
        /// </summary>
        int m_CurrentActionIndex = -1;

        private string m_MessageText = "";

        #endregion
        //--------------------------------------------------------------------------------
        #region CONSTRUCTION
        //--------------------------------------------------------------------------------


        public clsVMAsyncAction(string title, ReadOnlyCollection<IQuaneVelAsyncActionProvider> actionlist, Window wnd)
        {
            // Items are wrapped in the order of the provider list. Nothing starts until
            // StartAction is called.
            Title = title;

            m_Wnd = wnd;

            foreach (IQuaneVelAsyncActionProvider iaction in actionlist)
            {
                m_AsyncActionList.Add(new clsAsyncActionItem(iaction));
            }

            CommandCancel = new clsCommand(CommandCancel_Action);
        }
        #endregion

        //--------------------------------------------------------------------------------
        #region WPF PROPERTIES
        //--------------------------------------------------------------------------------

        public override void CloseUI()
        {
            // Items may report completion from other threads, so closing is posted to the GUI
            // thread, where CloseUI runs again and takes the else branch.
            if (((IQuaneVelUIKernel)PWApp.PWPO).GUIThreadInvoker.InvokeRequired)
            {
                ((IQuaneVelUIKernel)PWApp.PWPO).GUIThreadInvoker.BeginInvoke(new Action(CloseUI));
            }
            else
            {
                m_Wnd.DialogResult = !m_Cancel;
                m_Wnd.Close();
            }
        }

        #endregion

        //--------------------------------------------------------------------------------
        #region INTERNAL VIEWMODEL METHODS
        //--------------------------------------------------------------------------------

        /// <summary>
        /// Hier muss ein Lock erfolgen, da hier mehrere Threads darauf zugreifen können
        /// </summary>
        public void StartAction()
        {
            // For example, with two items the first call moves the index from -1 to 0 and starts
            // item 0. Its Done leads to a call that unhooks item 0, moves to 1 and starts item 1.
            // That item's Done moves the index to 2, nothing is left, and the window closes. Only
            // the index update is locked; hooking and starting happen outside the lock.
            clsAsyncActionItem aitem = null;
            clsAsyncActionItem precaitem = null;

            if (!m_Cancel)
            {
                lock (m_AsyncActionList)
                {
                    if (m_CurrentActionIndex >= 0 && m_CurrentActionIndex < m_AsyncActionList.Count)
                    {
                        precaitem = m_AsyncActionList[m_CurrentActionIndex];
                    }

                    m_CurrentActionIndex++;

                    if (m_CurrentActionIndex < m_AsyncActionList.Count)
                    {
                        aitem = m_AsyncActionList[m_CurrentActionIndex];
                    }

                }
            }

            if (precaitem != null)
            {
                precaitem.ActionStateChanged -= ActionItem_ActionStateChanged;
                precaitem.MessageTextChanged -= ActionItem_MessageTextChanged;
            }

            if (aitem != null)
            {
                // The previous item's message is cleared before the next item can report its own.
                MessageText = "";

                aitem.ActionStateChanged += ActionItem_ActionStateChanged;
                aitem.MessageTextChanged += ActionItem_MessageTextChanged;

                // A false return means the item did not start. Its handlers are removed and the
                // window is closed as if the list had ended.
                if (!aitem.StartAction())
                {
                    aitem.ActionStateChanged -= ActionItem_ActionStateChanged;
                    aitem.MessageTextChanged -= ActionItem_MessageTextChanged;
                    aitem = null;
                }
            }


            if (aitem == null)
            {
                CloseUI();
            }
        }

        private void ActionItem_MessageTextChanged(object sender, EventArgs e)
        {
            clsAsyncActionItem iitem = sender as clsAsyncActionItem;

            if (iitem != null)
            {
                MessageText = iitem.MessageText;
            }
        }

        private void ActionItem_ActionStateChanged(object sender, EventArgs e)
        {
            clsAsyncActionItem iitem = sender as clsAsyncActionItem;

            if (iitem != null)
            {
                // Only Done advances to the next item; every other state is ignored.
                if (iitem.ActionState == enumAsyncActionState.Done)
                {
                    StartAction();
                }
            }
        }

        #endregion
        //--------------------------------------------------------------------------------
        #region VIEWMODEL PROPERTY
        //--------------------------------------------------------------------------------
        public List<clsAsyncActionItem> AsyncActionList
        {
            get
            {
                return m_AsyncActionList;
            }
        }

        public string MessageText
        {
            get
            {
                return m_MessageText;
            }
            // Raises the change notice on every set, even when the value is the same.
            private set
            {
                m_MessageText = value;
                OnPropertyChanged("MessageText");
            }
        }

        public ICommand CommandCancel { get; private set; }

        public string Title { get; private set; }

        #endregion

        //--------------------------------------------------------------------------------
        #region VIEWMODEL METHODES
        //--------------------------------------------------------------------------------


        private void CommandCancel_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                // If an item is running, the user must confirm, and answering no leaves everything
                // unchanged. If no item is running, the flag is set without asking.
                clsAsyncActionItem mactionitem = null;

                bool docancel = true;

                lock (m_AsyncActionList)
                {
                    if (m_CurrentActionIndex >= 0 && m_CurrentActionIndex < m_AsyncActionList.Count)
                    {
                        mactionitem = m_AsyncActionList[m_CurrentActionIndex];
                    }
                }

                if (mactionitem != null)
                {
                    string mmes = "Stop \"%s\"? Stopping may cause unpredictable results and damaged projects.".Replace("%s", mactionitem.Caption);

                    if (((App)Application.Current).MessageBox(mmes, enumMsgBoxButtons.yesno) == enumMsgBoxResult.no)
                    {
                        docancel = false;
                    }
                    else
                    {
                        // The flag is set before CancelAction, so a Done raised by the cancelled
                        // item closes the window instead of starting the next item.
                        m_Cancel = true;
                        mactionitem.CancelAction();
                    }

                }

                if (docancel)
                {
                    m_Cancel = true;
                }

                PWDebug.TraceOut(null);

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        #endregion
    }
}
