namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Provides OLE message filtering to handle busy and not responding events for OLE automation servers.
    /// </summary>
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("00000016-0000-0000-C000-000000000046")]
    internal interface IOleMessageFilter
    {
        /// <summary>
        /// Handles all incoming messages.
        /// </summary>
        /// <param name="threadSafeUInt32">Structure of COM messages to be processed.</param>
        /// <param name="callType">Represents interface pointer.</param>
        /// <param name="threadUInt32">Represents handle of an XACT callback.</param>
        /// <param name="dwType">Additional type information about callback.</param>
        /// <returns>To returns defined SERVERCALL success.</returns>
        [PreserveSig]
        int HandleInComingCall(
            int threadSafeUInt32,
            System.IntPtr callType,
            int threadUInt32,
            System.IntPtr dwType);

        /// <summary>
        /// Handles all rejected messages.
        /// </summary>
        /// <param name="threadUInt32">Represents handle of an XACT callback.</param>
        /// <param name="threadUInt32Another">Status of current thread.</param>
        /// <param name="wType">Defines status of rejected thread.</param>
        /// <returns>To returns defined SERVERCALL success.</returns>
        [PreserveSig]
        int RetryRejectedCall(
            System.IntPtr threadUInt32,
            int threadUInt32Another,
            int wType);

        /// <summary>
        /// Handles all pending messages.
        /// </summary>
        /// <param name="threadUInt32">Represents handle of an XACT callback.</param>
        /// <param name="threadUInt32Another">Structure of COM messages to be processed.</param>
        /// <param name="wType">Represents status of current thread.</param>
        /// <returns>To returns defined PENDINGMSG success.</returns>
        [PreserveSig]
        int MessagePending(
            System.IntPtr threadUInt32,
            int threadUInt32Another,
            int wType);
    }
}
