namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentWindowCallbackFdt3
    {
    }
}
