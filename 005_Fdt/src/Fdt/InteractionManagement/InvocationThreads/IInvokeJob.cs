namespace Fdt.InteractionManagement.InvocationThreads
{
    /// <summary>
    /// A callback or event delivery queued on an invocation thread.
    /// </summary>
    internal interface IInvokeJob
    {
        void DoExecute();
    }
}
