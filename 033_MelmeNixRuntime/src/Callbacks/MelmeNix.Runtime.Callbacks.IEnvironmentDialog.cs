/*
 * Extends the window contract, with WPF and remote hosting, by a parameterless ShowModal.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentDialog : IEnvironmentWindow, IEnvironmentDtmUiHostRemote, IEnvironmentDtmUiHostWpf
    {
        void ShowModal();
    }
}
