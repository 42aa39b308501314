/*
 * Window contract: WPF and remote hosting, plus closing, close-request query and focus.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentWindow : IEnvironmentDtmUiHostRemote, IEnvironmentDtmUiHostWpf
    {
        void CloseWindow();
        bool OnDtmCloseRequest();
        void RequestFocus();
    }
}
