using System;
using System.Runtime.InteropServices;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Checks the COM environment that FDT 1.2 DTMs need before the runtime uses it.
    /// </summary>
    public static class ComEnvironmentValidator
    {
        /// <summary>
        /// Checks what the catalog update needs: on Windows, that the calling thread can use COM. Elsewhere there
        /// is no COM, so there is nothing to check (the FDT 1.2 runtime finds no DTMs).
        /// </summary>
        public static void ValidateAllComEnvironment()
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                return;
            }

            ValidateFdt100Component();
        }

        /// <summary>Checks that COM objects can be created on the calling thread (Windows only).</summary>
        public static void ValidateFdt100Component()
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                throw new PlatformNotSupportedException("FDT 1.2 DTMs are COM components and need Windows.");
            }

            var state = System.Threading.Thread.CurrentThread.GetApartmentState();
            if (state == System.Threading.ApartmentState.Unknown)
            {
                throw new COMException("The calling thread has no COM apartment.");
            }
        }
    }
}
