using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Threading;

namespace MelmeNix.Runtime.Utilities {
    internal static class ComObjectHelper {
        /// <summary>
        /// Objects that are null or not COM are ignored, so callers can pass any object.
        /// </summary>
        internal static void ReleaseComObject(object comObject) {
            if (!IsComObject(comObject))
                return;

            int refCount = Marshal.ReleaseComObject(comObject);
        }

        internal static void FinalReleaseComObject(object comObject) {
            if (!IsComObject(comObject))
                return;

            // FinalReleaseComObject drops the RCW reference count to zero, so any other managed
            // reference to this RCW becomes unusable.
            int refCount = Marshal.FinalReleaseComObject(comObject);
        }

        /// <summary>
        /// Calls to this method are compiled only when TRACE_COM_INTEROP is defined.
        /// </summary>
        [Conditional("TRACE_COM_INTEROP")]
        internal static void TraceRcw<T>(T instance, string message) where T : class {
            if (!IsComObject(instance))
                return;

            // just for debugging purposes to force a breakpoint at the spot where is:
            Thread thread = Thread.CurrentThread;
        }

        [Conditional("TRACE_COM_INTEROP")]
        private static void TraceRelease(string operation, object comObject, int newRefCount) {
            // just for debugging purposes to force a breakpoint at the spot where is:
            Thread thread = Thread.CurrentThread;
        }

        private static bool IsComObject(object comObject) {
            return (comObject != null) && (comObject.GetType().IsCOMObject);
        }
    }
}
