// Stand-in for the COM interop declarations Ralronex.COMInterop: the COM interface IPropertyBag.
using System.Runtime.InteropServices;

namespace Ralronex.COMInterop
{
    /// <summary>
    /// COM interop declaration of IPropertyBag, which reads and writes named VARIANT values.
    /// </summary>
    [ComImport, Guid("55272A00-42CB-11CE-8135-00AA004BB851"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface UCOMIPropertyBag
    {
        void Read([In, MarshalAs(UnmanagedType.LPWStr)] string propertyName, [Out, MarshalAs(UnmanagedType.Struct)] out object variant, [In, MarshalAs(UnmanagedType.Interface)] UCOMIErrorLog errorLog);

        void Write([In, MarshalAs(UnmanagedType.LPWStr)] string propertyName, [In, MarshalAs(UnmanagedType.Struct)] ref object variant);
    }
}
