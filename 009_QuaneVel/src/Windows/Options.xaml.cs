using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using QuaneVel.Classes.ViewModel;

namespace QuaneVel.Windows
{
    /// <summary>
    /// Interaktionslogik für Options.xaml
    /// </summary>
    public partial class wpfOptions : PWUtil.WPF.Windows.wndBaseWpf
    {
        /// <summary>
        /// Member references
        /// </summary>
        private clsVMOptions m_Viewmodel;

        /// <summary>
        /// Shows the options modally and returns nothing. The view model gets this window's
        /// SetLanguage as a delegate, so it can apply a language change itself.
        /// </summary>
        public static void FactoryShowDialog(Window parent)
        {
            wpfOptions wpfdlg = new wpfOptions();
            // Must be assigned before ShowDialog, since OnSourceInitialized binds it as
            // DataContext.
            wpfdlg.m_Viewmodel = new clsVMOptions(wpfdlg.SetLanguage); // The SetLanguage call is deferred until the dialog is closed to reduce flickering
            wpfdlg.Owner = parent;
            wpfdlg.ShowDialog();
            if (parent != null)
                PWUtil.WPF.Classes.General.clsWPFWindowHelper.BringWindowToFront(parent);
        }

        public wpfOptions()
        {
            InitializeComponent();

            // Language
            this.AddTranslateControl(this);
            this.AddTranslateControl(this.lblLanguage);
            this.AddTranslateControl(this.lblShowError);
            this.AddTranslateControl(this.chkShowError);
            this.AddTranslateControl(this.lblSingleInstance);
            this.AddTranslateControl(this.chkSingleInstance);
            this.AddTranslateControl(this.lblDeviceCatalogue);
            this.AddTranslateControl(this.chkUseProtectedCatalogueScanner);
            this.AddTranslateControl(this.lblProjectViewSort);
            this.AddTranslateControl(this.lblUpdateService);
            this.AddTranslateControl(this.chkUseUpdateService);
            this.AddTranslateControl(this.btOK);
            this.AddTranslateControl(this.btCancel);
            // Runs after every control is registered, so each registered control receives the
            // current main language.
            SetLanguage(((TorneRo.App)System.Windows.Application.Current).MainLanguage);
        }

        /// <summary>
        /// Is called when the window handle is created
        /// </summary>
        protected override void OnSourceInitialized(EventArgs e)
        {
            // Viewmodel
            this.DataContext = m_Viewmodel;

            // Remove Icon from title to reduce title height
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);
        }

        /// <summary>
        /// Setting DialogResult closes the modal dialog. Cancel closes through IsCancel without
        /// reaching this handler.
        /// </summary>
        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            // Setting flag for windows.forms compatibility.
            // SetLanguage is called after the window is closed to reduce flickering on language change
            DialogResult = true;
        }
    }
}
