using System;
using System.Diagnostics;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Base of the runtime's event classes. An exception thrown by a caller's handler is logged and does not
    /// reach the runtime.
    /// </summary>
    public abstract class BaseEvents : MarshalByRefObject
    {
        public static void LogException(Exception ex)
        {
            System.Diagnostics.Trace.TraceError("Exception in event handler: {0}", ex);
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }
    }
}
