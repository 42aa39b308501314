/*
 * State screen that builds its XAML layout and registers its cancel button for translation.
 */
using System.Windows;
using System.Windows.Controls;

namespace PWDC.Controls.States
{
    /// <summary>
    /// Interaction logic for ctrlStateWpfWaitDialog.xaml
    /// </summary>
    public partial class ctrlStateWpfWaitDialog : ctrlStateWpf
    {
        public ctrlStateWpfWaitDialog()
        {
            InitializeComponent();
            this.AddTranslateControl(this.btCancel);
        }
    }
}
