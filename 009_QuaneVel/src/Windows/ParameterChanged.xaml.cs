/*
 * Shows a modal dialog about changed parameters and returns the choice recorded in its view model.
 * The factory creates the window, assigns a fresh clsVMParameterChanged, sets the owner and calls
 * ShowDialog. The view model becomes the data context only in OnSourceInitialized, which runs
 * inside ShowDialog, so it must be assigned before that call.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using QuaneVel.Classes.ViewModel;

namespace QuaneVel.Windows
{
    /// <summary>
    /// Interaktionslogik für ParameterChanged.xaml
    /// </summary>
    public partial class wpfParameterChanged : PWUtil.WPF.Windows.wndBaseWpf
    {
        private clsVMParameterChanged m_Viewmodel;

        public static JALREFEN.Enumerations.QuaneVelEnumMessageReturn FactoryShowDialog(Window parent)
        {
            wpfParameterChanged wpfdlg = new wpfParameterChanged();
            wpfdlg.m_Viewmodel = new clsVMParameterChanged();
            wpfdlg.Owner = parent;
            wpfdlg.ShowDialog();
            if (parent != null)
                PWUtil.WPF.Classes.General.clsWPFWindowHelper.BringWindowToFront(parent);
            // The answer is read from the view model's ReturnValue, not from DialogResult.
            return wpfdlg.m_Viewmodel.ReturnValue;
        }

        public wpfParameterChanged()
        {
            InitializeComponent();

            // Language
            this.AddTranslateControl(this);
            // Translation registration covers the window, both info labels and four buttons before
            // the main language is applied.
            this.AddTranslateControl(this.lblInfo1);
            this.AddTranslateControl(this.lblInfo2);
            this.AddTranslateControl(this.btYes);
            this.AddTranslateControl(this.btNo);
            this.AddTranslateControl(this.btCancel);
            this.AddTranslateControl(this.btHelp);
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

            // Remove close button
           PWUtil.WPF.Classes.General.clsWindowHelper.RemoveCloseButton(this);
        }

        /// <summary>
        /// Setting DialogResult on a modal window also closes it.
        /// </summary>
        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            // Setting flag for windows.forms compatibility.
            DialogResult = true;
        }
    }
}
