/*
 * Declares a COM interface, identified by its GUID, whose single method returns a string
 * marshalled from a BSTR.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Ralronex.Fdt100
{
    [ComImport]
    [Guid("87DCC81C-9F97-46C2-A483-5a89b155204c")]
    public interface IBtmInformation
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetInformation();
    }
}
