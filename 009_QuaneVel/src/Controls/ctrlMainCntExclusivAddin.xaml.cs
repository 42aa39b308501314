/*
 * Main content control whose base receives a new clsVMMainCntExclusivAddin built from the
 * seamlessmode flag, before InitializeComponent loads the XAML.
 */
using QuaneVel.Classes.Kernel;
using QuaneVel.Classes.ViewModel;
using System.Windows;
using System.Windows.Controls;

namespace QuaneVel.Controls
{
    /// <summary>
    /// Interaction logic for ctrlMainCntExclusivAddin.xaml
    /// </summary>
    public partial class ctrlMainCntExclusivAddin : QuaneVel.Controls.ctrlMainCnt
    {
        public ctrlMainCntExclusivAddin(bool seamlessmode):base(new clsVMMainCntExclusivAddin(seamlessmode))
        {
            InitializeComponent();
        }
    }
}
