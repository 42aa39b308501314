namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Provides OLE messages pending to handle enum.
    /// </summary>
    internal enum PENDINGMSG
    {
        /// <summary>
        /// Cancels an outgoing call.
        /// </summary>
        PENDINGMSG_CANCELCALL,

        /// <summary>
        /// Waits until no process.
        /// </summary>
        PENDINGMSG_WAITNOPROCESS,

        /// <summary>
        /// Waits until default process.
        /// </summary>
        PENDINGMSG_WAITDEFPROCESS
    }
}
