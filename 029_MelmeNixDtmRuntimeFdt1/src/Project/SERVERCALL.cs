namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Provides define incoming calls from other threads enum.
    /// </summary>
    internal enum SERVERCALL
    {
        /// <summary>
        /// SERVERCALL_ISHANDLED provides incoming calls from another thread and handles immediately.
        /// </summary>
        SERVERCALL_ISHANDLED,

        /// <summary>
        /// SERVERCALL_REJECTED provides incoming calls from another thread and rejects immediately.
        /// </summary>
        SERVERCALL_REJECTED,

        /// <summary>
        /// SERVERCALL_RETRYLATER provides incoming calls from another thread; the default is to tell the caller to retry later.
        /// </summary>
        SERVERCALL_RETRYLATER
    }
}
