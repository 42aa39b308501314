/*
 * Modal dialog for editing a tag name. FactoryShowDialog puts the caller's value in the text box,
 * shows the window owned by the parent and writes the edited text back through the ref parameter
 * only when OK closes the dialog and the text has changed. The constructor registers controls for
 * translation and then applies the application's main language. Once the window handle exists, the
 * icon and the minimise and maximise buttons are removed.
 */
using System;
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

using PWUtil.WPF.Classes.GridControl;

namespace QuaneVel.Windows
{
    /// <summary>
    /// dialog for tag entry
    /// </summary>
    public partial class wndSetTagname : PWUtil.WPF.Windows.wndBaseWpf
    {
        public static bool FactoryShowDialog( Window parent, ref string tagname )
        {
            bool RetVal = false;

            wndSetTagname dlg = new wndSetTagname();
            dlg.Owner = parent;
            dlg.txtTag.Text = tagname;
            if ( dlg.ShowDialog() == true )
            {
                // The method returns true only for a real change: OK with the text unchanged, or
                // any close without OK, leaves RetVal false and tagname untouched.
                if( tagname != dlg.txtTag.Text )
                {
                    tagname = dlg.txtTag.Text;
                    RetVal = true;
                }
            }

            return RetVal;
        }

        /// <summary>
        /// constructor
        /// </summary>
        public wndSetTagname()
        {
            InitializeComponent();

            AddTranslateControl(this);
            AddTranslateControl(lblTag);
            AddTranslateControl(btOk);
            AddTranslateControl(btCancel);
            SetLanguage(((TorneRo.App)Application.Current).MainLanguage);
        }

        /// <summary>
        /// close the forms icon
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSourceInitialized(EventArgs e)
        {
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveMinimizeButton(this);
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveMaximizeButton(this);
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // Puts the cursor in the tag box so typing can start at once.
            txtTag.Focus();
        }

        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            // A true DialogResult is what makes ShowDialog in FactoryShowDialog return true.
            DialogResult = true;
            Close();
        }
    }
}
