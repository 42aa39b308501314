// Stand-in for the COM interop declarations Ralronex.COMInterop: the COM interface IPersist.
using System;
using System.Runtime.InteropServices;

namespace Ralronex.COMInterop
{
    [ComImport, Guid("0000010C-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface UCOMIPersist
    {
        void GetClassID(out Guid pClassID);
    }
}
