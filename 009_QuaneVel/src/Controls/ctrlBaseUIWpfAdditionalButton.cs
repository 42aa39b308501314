/*
 * Base control type for additional buttons; adds nothing beyond ctrlBaseWpf.
 */
using PWUtil.WPF.Controls;

namespace QuaneVel.Controls
{
    public class ctrlBaseUIWpfAdditionalButton : ctrlBaseWpf
    {
        public ctrlBaseUIWpfAdditionalButton():base()
        {
        }
    }
}
