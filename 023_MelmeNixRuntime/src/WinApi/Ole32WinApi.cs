/*
 * Declares ole32 functions for unloading unused COM libraries and for COM-aware waiting.
 * SleepAndCoWait waits on an event that nothing sets, so CoWaitForMultipleHandles returns after
 * the given milliseconds and lets COM's wait handling run meanwhile.
 */
using System.Runtime.InteropServices;
using System.Threading;

namespace MelmeNix.Runtime.WinApi {
    internal class Ole32WinApi {
        [DllImport("ole32.dll")]
        public static extern void CoFreeUnusedLibraries();

        [DllImport("ole32.dll")]
        public static extern void CoFreeUnusedLibrariesEx(uint unloadDelay, uint reserved);

        [DllImport("ole32.dll")]
        public static extern int CoWaitForMultipleHandles(uint dwFlags, uint dwTimeout, uint cHandles, System.IntPtr[] pHandles, out uint lpdwindex);

        public static void SleepAndCoWait(uint milliseconds) {
            var waitEvent = new ManualResetEvent(false);
            var handles = new[] { waitEvent.SafeWaitHandle.DangerousGetHandle() };

            uint index;
            CoWaitForMultipleHandles(0, milliseconds, (uint)handles.Length, handles, out index);
        }
    }
}
