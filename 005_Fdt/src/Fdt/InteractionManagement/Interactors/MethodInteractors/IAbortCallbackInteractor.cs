using Fdt.Communication;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// Delivers the abort callback of a connection on the invocation thread.
    /// </summary>
    internal interface IAbortCallbackInteractor
    {
        void SignalAsyncAbort(AbortMessage abortMessage);
    }
}
