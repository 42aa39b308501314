/*
 * Main application window backed by a clsVMWndMain view model. It focuses each new main content
 * the view model reports, passes language changes on to the view model, and on closing lets the
 * view model veto the close. Position restore and save happen only when the constructor flag is
 * set.
 */
using QuaneVel.Classes.ViewModel;
using PWUtil.WPF.Classes.General;
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;


namespace QuaneVel.Windows
{
    /// <summary>
    /// Interaktionslogik für MainWindow.xaml
    /// </summary>
    public partial class wpfMain : PWUtil.WPF.Windows.wndBaseWpf
    {
        private object m_LockObject = new object();
        private bool m_RestorePosition = true;
        private clsVMWndMain m_ViewModel;

        public wpfMain(bool restoreposition)
        {
            InitializeComponent();

            // Viewmodel
            m_ViewModel = new clsVMWndMain();
            m_ViewModel.MainContentSet += ViewModel_MainContentSet;
            this.DataContext = m_ViewModel;

            m_RestorePosition = restoreposition;
            if (restoreposition)
            {
                // Set position
                PWUtil.WPF.Classes.General.clsWindowHelper.RestorePosition((JALREFEN.Interfaces.IQuaneVelUIKernel)((TorneRo.App)System.Windows.Application.Current).PWApp.PWPO, this, true, true, "", "");
            }
        }

        /// <summary>
        /// Set the keyboard focus to the new control if possible
        /// </summary>
        private void ViewModel_MainContentSet(object sender, System.EventArgs e)
        {
            // Focus is tried only when the new content is a UIElement; other content objects are
            // left alone.
            if (this.ctrlContent.Content is UIElement)
                ((UIElement)this.ctrlContent.Content).Focus();
            
        }

        public clsVMWndMain ViewModel { get { return m_ViewModel; } }

        protected override void OnClosing(CancelEventArgs e)
        {
            // The position is saved before the view model is asked, so it is written even when the
            // close is then cancelled.
            if (m_RestorePosition)
                PWUtil.WPF.Classes.General.clsWindowHelper.SavePosition((JALREFEN.Interfaces.IQuaneVelUIKernel)((TorneRo.App)System.Windows.Application.Current).PWApp.PWPO, this, "");
            // A false result from TryClose keeps the window open; an exception from it is
            // swallowed, so the close goes ahead.
            try
            {
                if (!m_ViewModel.TryClose())
                    e.Cancel = true;
            }
            catch (Exception) { ; }
        }

        public override void SetLanguage(PWUtil.Language.Classes.Language language)
        {
            base.SetLanguage(language);
            this.ViewModel.SetLanguage(language);
        }
    }
}
