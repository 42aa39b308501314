namespace MelmeNix.Interop
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Declaration of the COM IPersist interface.
    /// </summary>
    [ComImport]
    [Guid("0000010C-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComVisible(false)]
    public interface UCOMIPersist
    {
        void GetClassID(out Guid pClassID);
    }
}
