/*
 * Shows a modal message box and returns which button closed it. Both button-set overloads build
 * the dialog through the private constructor, preset a default result, choose the visible buttons
 * from enumMsgBoxButtons, attach an owner, call ShowDialog and then read m_Result. The click
 * handlers overwrite m_Result and close the window. OnSourceInitialized runs inside ShowDialog
 * after the factory setup; it fixes the Enter and Escape keys and strips the title icon and close
 * button. One overload takes a WinForms IWin32Window owner, the other a WPF Window.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using QuaneVel.Classes.ViewModel;
using PWUtil.WPF.Interfaces;

namespace QuaneVel.Windows
{
    /// <summary>
    /// Interaktionslogik für MessageBox.xaml
    /// </summary>
    public partial class wpfMessageBox : PWUtil.WPF.Windows.wndBaseWpf
    {
        /// <summary>
        /// Member refrences
        /// </summary>
        private clsViewModelMessageBox m_Viewmodel;
        /// <summary>
        /// Result handed back by the factories; preset per button set and overwritten by whichever
        /// button handler runs.
        /// </summary>
        private enumMsgBoxResult m_Result;

        /// <summary>
        /// Shorthand for an OK-only box with a WPF owner; the result is discarded because OK is the
        /// only choice.
        /// </summary>
        public static void FactoryShowMessageBox(Window parent, string text)
        {
            FactoryShowMessageBox(parent, text, enumMsgBoxButtons.OK);
        }

        /// <summary>
        /// Variant for a WinForms or Win32 owner, which cannot be set through Window.Owner, so the
        /// native handle is attached instead.
        /// </summary>
        public static enumMsgBoxResult FactoryShowMessageBox(System.Windows.Forms.IWin32Window parent, string text, enumMsgBoxButtons buttons)
        {
            wpfMessageBox wpfdlg = new wpfMessageBox(new clsViewModelMessageBox(text));
            // The preset result is what is returned if the dialog closes without any button
            // handler running. For sets with Cancel or No it is the negative choice; for example,
            // YesNo starts as No.
            switch (buttons)
            {
                case enumMsgBoxButtons.OK:
                    wpfdlg.m_Result = enumMsgBoxResult.OK;
                    break;

                case enumMsgBoxButtons.OKCancel:
                    wpfdlg.m_Result = enumMsgBoxResult.Cancel;
                    wpfdlg.btOK.IsCancel = false;
                    wpfdlg.btCancel.Visibility = Visibility.Visible;
                    break;

                case enumMsgBoxButtons.YesNo:
                    wpfdlg.m_Result = enumMsgBoxResult.No;
                    wpfdlg.btNo.Visibility = Visibility.Visible;
                    wpfdlg.btYes.Visibility = Visibility.Visible;
                    wpfdlg.btOK.Visibility = Visibility.Collapsed;
                    break;

                case enumMsgBoxButtons.YesNoCancel:
                    wpfdlg.m_Result = enumMsgBoxResult.Cancel;
                    wpfdlg.btNo.Visibility = Visibility.Visible;
                    wpfdlg.btNo.IsCancel = false;
                    wpfdlg.btYes.Visibility = Visibility.Visible;
                    wpfdlg.btCancel.Visibility = Visibility.Visible;
                    wpfdlg.btOK.Visibility = Visibility.Collapsed;
                    break;
            }

            // Set owner
            if (parent != null)
            {
                // WindowInteropHelper links the dialog to the owner's native handle so it stays
                // above that window.
                System.Windows.Interop.WindowInteropHelper x = new WindowInteropHelper(wpfdlg);
                x.Owner = parent.Handle;
            }
            else
            {
                // Without an owner the box is made topmost so it is not hidden behind other
                // windows.
                wpfdlg.Topmost = true;
            }

            // Show dialog modal
            wpfdlg.ShowDialog();

            // Return result
            return wpfdlg.m_Result;
        }

        /// <summary>
        /// Same button setup as the IWin32Window overload, but this one uses Window.Owner and
        /// afterwards brings the parent window to the front.
        /// </summary>
        public static enumMsgBoxResult FactoryShowMessageBox(Window parent, string text, enumMsgBoxButtons buttons)
        {
            wpfMessageBox wpfdlg = new wpfMessageBox(new clsViewModelMessageBox(text));
            switch (buttons)
            {
                case enumMsgBoxButtons.OK:
                    wpfdlg.m_Result = enumMsgBoxResult.OK;
                    break;

                case enumMsgBoxButtons.OKCancel:
                    wpfdlg.m_Result = enumMsgBoxResult.Cancel;
                    wpfdlg.btOK.IsCancel = false;
                    wpfdlg.btCancel.Visibility = Visibility.Visible;
                    break;

                case enumMsgBoxButtons.YesNo:
                    wpfdlg.m_Result = enumMsgBoxResult.No;
                    wpfdlg.btNo.Visibility = Visibility.Visible;
                    wpfdlg.btYes.Visibility = Visibility.Visible;
                    wpfdlg.btOK.Visibility = Visibility.Collapsed;
                    break;

                case enumMsgBoxButtons.YesNoCancel:
                    wpfdlg.m_Result = enumMsgBoxResult.Cancel;
                    wpfdlg.btNo.Visibility = Visibility.Visible;
                    wpfdlg.btNo.IsCancel = false;
                    wpfdlg.btYes.Visibility = Visibility.Visible;
                    wpfdlg.btCancel.Visibility = Visibility.Visible;
                    wpfdlg.btOK.Visibility = Visibility.Collapsed;
                    break;
            }

            // Set owner
            if (parent != null)
                wpfdlg.Owner = parent;
            else
                wpfdlg.Topmost = true;

            // Show dialog modal
            wpfdlg.ShowDialog();

            // Bring parent window to front
            if (parent != null)
                PWUtil.WPF.Classes.General.clsWPFWindowHelper.BringWindowToFront(parent);

            // Return result
            return wpfdlg.m_Result;
        }

        /// <summary>
        /// Private, so instances come only from the factories. The data context is set before
        /// InitializeComponent so bindings find the view model as soon as the XAML is loaded.
        /// </summary>
        private wpfMessageBox(clsViewModelMessageBox viewmodel)
        {
            this.m_Viewmodel = viewmodel;
            // Viewmodel
            this.DataContext = m_Viewmodel;
            InitializeComponent();
            // Registers the window and all four buttons for translation, then applies the
            // application's main language to them.
            this.AddTranslateControl(this);
            this.AddTranslateControl(this.btOK);
            this.AddTranslateControl(this.btCancel);
            this.AddTranslateControl(this.btYes);
            this.AddTranslateControl(this.btNo);
            SetLanguage(((TorneRo.App)System.Windows.Application.Current).MainLanguage);
        }

        /// <summary>
        /// Is called when the window handle is created
        /// </summary>
        protected override void OnSourceInitialized(EventArgs e)
        {
            // Add short cut key Enter
            btOK.IsDefault = true;
            // Runs when the handle is created, after the factory has configured the buttons. Escape
            // triggers OK only when no Cancel button is shown.
            btOK.IsCancel = btCancel.Visibility != Visibility.Visible;

            // Remove Icon from title to reduce title height
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);

            // Remove close button
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveCloseButton(this);
        }

        /// <summary>
        /// Each click handler records its result and closes the window, which ends ShowDialog in
        /// the factory; the factory then returns m_Result.
        /// </summary>
        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            m_Result = enumMsgBoxResult.OK;
            this.Close();
        }

        private void btYes_Click(object sender, RoutedEventArgs e)
        {
            m_Result = enumMsgBoxResult.Yes;
            this.Close();
        }

        private void btNo_Click(object sender, RoutedEventArgs e)
        {
            m_Result = enumMsgBoxResult.No;
            this.Close();
        }

        private void btCancel_Click(object sender, RoutedEventArgs e)
        {
            m_Result = enumMsgBoxResult.Cancel;
            this.Close();
        }
    }
}
