using System;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Class takes over the responsibility of resuming COM synchronous message calls.
    /// Based on the sample given by MSDN sample 332072 "Application Stops Responding When You Make a Synchronized Cross-Apartment Method Call"
    /// http://support.microsoft.com/?scid=kb%3Ben-us%3B332072&x=12&y=11
    /// </summary>
    internal class MessageFilter : IOleMessageFilter
    {
        private IOleMessageFilter previousFilter;

        public MessageFilter()
        {
        }

        #region IOleMessageFilter

        public int HandleInComingCall(int dwCallType, IntPtr hTaskCaller, int dwTickCount, IntPtr lpInterfaceInfo)
        {
            // Every incoming call is accepted, so calls into this thread are never refused.
            return (int)SERVERCALL.SERVERCALL_ISHANDLED;
        }

        /// <summary>
        /// During COM synchronous call there is a sub message loop in the main thread waiting for a DEFAULTHANDLER_TABLE_MESSAGE (see thread with ProcessThreadStateEnum.Wait).
        /// This function just duplicate the above message, This permit to start multiple cascading method call in the same thread.
        /// </summary>
        public int MessagePending(IntPtr hTaskCallee, int dwTickCount, int dwPendingType)
        {
            // Pending messages get the default handling while an outgoing call waits.
            return (int)PENDINGMSG.PENDINGMSG_WAITDEFPROCESS;
        }

        public int RetryRejectedCall(IntPtr hTaskCallee, int dwTickCount, int dwRejectType)
        {
            // A return of -1 cancels the call, so the caller gets a failure instead of waiting.
            if (dwRejectType == (int)SERVERCALL.SERVERCALL_REJECTED)
            {
                return -1; // Too busy; cancel call
            }

            if (dwRejectType == (int)SERVERCALL.SERVERCALL_RETRYLATER)
            {
                // Retry the call after a short delay (in milliseconds).
                return 120;
            }

            return 0; // Retry the call immediately
        }

        #endregion

        #region Register/Revoke

        public void Register()
        {
            // The previous filter is kept so Revoke can restore it; Register and Revoke must run
            // on the same thread.
            CoRegisterMessageFilter(this, out this.previousFilter);
        }

        public void Revoke()
        {
            IOleMessageFilter oldFilter;
            CoRegisterMessageFilter(this.previousFilter, out oldFilter);
            this.previousFilter = null;
        }

        #endregion

        [DllImport("Ole32.dll")]
        static extern int CoRegisterMessageFilter(IOleMessageFilter newFilter, out IOleMessageFilter oldFilter);
    }
}
