namespace MelmeNix.Runtime
{
    /// <summary>
    /// The runtime's trace message texts that the interop logs. The texts are not in the repository: each message gives
    /// its own name.
    /// </summary>
    internal static class Messages
    {
        internal static string CM_ClassicFdtOperationConnectRequestReceived
        {
            get { return nameof(CM_ClassicFdtOperationConnectRequestReceived); }
        }
    }
}
