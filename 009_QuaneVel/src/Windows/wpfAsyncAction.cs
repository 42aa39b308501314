using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Automation;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Markup;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Media.Media3D;
using System.Windows.Media.TextFormatting;
using System.Windows.Shell;

using QuaneVel.Classes.ViewModel;

using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.GridControl;

namespace QuaneVel.Windows
{
    /// <summary>
    /// dialog executing a list of asynchronous actions
    /// </summary>
    public partial class wpfAsyncAction : PWUtil.WPF.Windows.wndBaseWpf
    {
        clsVMAsyncAction m_Viewmodel;

        /// <summary>
        /// initialise the dialog with the given list of action
        /// and show the dialog
        /// </summary>
        /// <param name="parent">window the dialog belongs to</param>
        /// <param name="title">Dialog title</param>
        /// <param name="actionlist">list of async action, initialized with no arguments, start is not called.</param>
        public static bool FactoryShowDialog(Window parent, string title, ReadOnlyCollection<IQuaneVelAsyncActionProvider> actionlist)
        {
            // Returns DialogResult, with null counting as false. The actions arrive unstarted, and
            // the view model starts them only once the window is shown.
            bool RetVal = false;

            wpfAsyncAction dlg = new wpfAsyncAction();
            // The view model must exist before ShowDialog, because OnSourceInitialized binds it
            // and the timer starts it.
            dlg.m_Viewmodel = new clsVMAsyncAction(title, actionlist, dlg);
            dlg.Owner = parent;
            dlg.ShowDialog();
            if (dlg.DialogResult.HasValue == true)
                RetVal = dlg.DialogResult.Value;

            //bring QuaneVel to front
            if (parent != null)
                PWUtil.WPF.Classes.General.clsWPFWindowHelper.BringWindowToFront(parent);

            return RetVal;
        }

        /// <summary>
        /// constructor
        /// </summary>
        public wpfAsyncAction()
        {
            InitializeComponent();

            AddTranslateControl(this);
            AddTranslateControl(btCancel);
            SetLanguage(((TorneRo.App)Application.Current).MainLanguage);
        }

        /// <summary>
        /// callback on window handle created
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSourceInitialized(EventArgs e)
        {
            DataContext = m_Viewmodel;
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);

            //start thread asynchronous to enshure window is displayed before
            System.Windows.Threading.DispatcherTimer timer = new System.Windows.Threading.DispatcherTimer();
            // A one-shot 10 ms timer defers StartAction so that the window is displayed before any
            // action runs.
            timer.Interval = TimeSpan.FromMilliseconds(10);
            timer.Tick += Timer_Tick;
            timer.Start();
        }

        /// <summary>
        /// timer callback for starting the asynchronous action
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void Timer_Tick(object sender, EventArgs e)
        {
            System.Windows.Threading.DispatcherTimer timer = sender as System.Windows.Threading.DispatcherTimer;
            if (timer != null)
            {
                // Stopped on the first tick, so StartAction is called only once.
                timer.Stop();

                m_Viewmodel.StartAction();
            }
        }
    }
}
