namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentDtmUiHostFdt3
    {
    }
}
