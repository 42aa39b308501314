/*
 * Contract for a child window that shows or closes a view model and toggles a progress indicator.
 */
using QuaneVel.Classes.ViewModel;
using JALREFEN.Interfaces;

namespace QuaneVel.Interfaces
{
    internal interface IChildWindow
    {
        bool ProgressEnabled { get; set; }
        void ShowUi(clsVMBaseUI viewmodel, IQuaneVelProjectNode projectnode = null);
        void CloseUi(string hashkey, clsVMBaseUI viewmodel);
    }
}
