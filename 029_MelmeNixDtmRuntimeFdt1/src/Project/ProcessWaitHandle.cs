/*
 * Lets a native handle be waited on as a WaitHandle, without closing that handle on dispose.
 */
using System;
using System.Threading;

using Microsoft.Win32.SafeHandles;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    internal class ProcessWaitHandle : WaitHandle
    {
        public ProcessWaitHandle(IntPtr handle)
        {
            SafeWaitHandle = new SafeWaitHandle(handle, false);
        }
    }
}
