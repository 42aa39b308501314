/*
 * Lets a DTM UI host take a Windows Forms UserControl supplied by the caller.
 */
using System.Windows.Forms;

namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentDtmUiHostFdt1UserControl
    {
        void AddControl(UserControl userControl);
    }
}
