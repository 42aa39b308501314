/*
 * Placeholder screen that ctrlMainUI shows when no state screen is hosted; it builds its layout
 * and registers its single label for translation.
 */
using System.Windows;
using System.Windows.Controls;

namespace PWDC.Controls
{
    /// <summary>
    /// Interaction logic for ctrlWpfNoState.xaml
    /// </summary>
    public partial class ctrlWpfNoState : ctrlBaseWpf
    {
        public ctrlWpfNoState()
            : base()
        {
            InitializeComponent();
            AddTranslateControl(this.lblNoState);
        }

    }
}
