using PWUtil.WPF.Classes.ViewModel;

using System.Windows;

namespace QuaneVel.Classes.ViewModel
{
    public abstract class clsViewModelBase : clsVMBase
    {
        public clsViewModelBase()
        {
        }
        
        /// <summary>
        /// Resolved on each access from the current application, which must be a
        /// TorneRo.App.
        /// </summary>
        public clsQuaneVelApplication PWApp
        {
            get
            {
                return ((TorneRo.App)Application.Current).PWApp;
            }
        }
    }
}
