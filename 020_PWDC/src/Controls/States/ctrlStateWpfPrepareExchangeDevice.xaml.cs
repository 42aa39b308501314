/*
 * State screen with yes and no buttons and title, description and question texts; the constructor
 * builds the XAML layout and registers those five elements for translation.
 */
using System.Windows;
using System.Windows.Controls;
using PWDC.Classes.Data;

namespace PWDC.Controls.States
{
    /// <summary>
    /// Interaction logic for ctrlStateWpfPrepareExchangeDevice.xaml
    /// </summary>
    public partial class ctrlStateWpfPrepareExchangeDevice : ctrlStateWpf
    {
        public ctrlStateWpfPrepareExchangeDevice()
        {
            InitializeComponent();
            AddTranslateControl(this.btNo);
            AddTranslateControl(this.btYes);
            AddTranslateControl(this.txtDescription);
            AddTranslateControl(this.txtQuestion);
            AddTranslateControl(this.txtTitle);
        }
    }
}
