/*
 * Startup window whose data context is a clsVMStartup built from the mode flag and version passed
 * in.
 */
using QuaneVel.Classes.ViewModel;
using System.Windows;

namespace QuaneVel.Windows
{
    public partial class wpfStartup : Window
    {
        public wpfStartup(bool pwdcmode, modVersion.QuaneVelVersion pwver)
        {
            InitializeComponent();
            this.DataContext = new clsVMStartup(pwdcmode, pwver);
        }
    }
}
