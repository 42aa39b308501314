namespace MelmeNix.Interop
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Declaration of the COM IPropertyBag interface; members must stay in vtable order.
    /// </summary>
    [ComImport]
    [Guid("55272A00-42CB-11CE-8135-00AA004BB851")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComVisible(false)]
    public interface UCOMIPropertyBag
    {
        void Read([In, MarshalAs(UnmanagedType.LPWStr)] string propertyName, [Out, MarshalAs(UnmanagedType.Struct)] out object variant, [In, MarshalAs(UnmanagedType.Interface)] UCOMIErrorLog errorLog);

        void Write([In, MarshalAs(UnmanagedType.LPWStr)] string propertyName, [In, MarshalAs(UnmanagedType.Struct)] ref object variant);
    }
}
