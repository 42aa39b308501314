using System;
using System.Runtime.InteropServices;

namespace MelmeNix.Runtime.Utilities.Native
{
    /// <summary>Functions of ole32.dll the FDT 1.2 runtime calls (Windows only).</summary>
    internal static class Ole32
    {
        [DllImport("ole32.dll", CharSet = CharSet.Unicode, EntryPoint = "ProgIDFromCLSID")]
        private static extern int ProgIDFromCLSIDNative([In] ref Guid clsid, [MarshalAs(UnmanagedType.LPWStr)] out string lplpszProgId);

        /// <summary>The ProgId registered for a COM class; progId stays as it is when none is registered.</summary>
        public static int ProgIDFromCLSID(ref Guid clsId, ref string progId)
        {
            string found;
            int result = ProgIDFromCLSIDNative(ref clsId, out found);
            if (result == 0)
            {
                progId = found;
            }

            return result;
        }
    }
}
