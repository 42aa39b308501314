/*
 * Single-member contract for handing over a WPF UIElement to host.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentDtmUiHostWpf
    {
        void AddWPFControl(System.Windows.UIElement uiElement);
    }
}
