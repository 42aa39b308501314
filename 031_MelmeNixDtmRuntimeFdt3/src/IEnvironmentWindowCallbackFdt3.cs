namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Callback of a caller's window that hosts a user interface of an FDT 3 DTM.
    /// </summary>
    public interface IEnvironmentWindowCallbackFdt3 : IEnvironmentWindowCallback
    {
    }
}
