/*
 * Declares COM IErrorLog, which UCOMIPropertyBag.Read takes to report errors met while reading
 * properties.
 */
namespace MelmeNix.Interop
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Declaration of the COM IErrorLog interface.
    /// </summary>
    [ComImport]
    [Guid("3127CA40-446E-11CE-8135-00AA004BB851")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComVisible(false)]
    public interface UCOMIErrorLog
    {
        /// <summary>
        /// Each reported error names its property and carries the details as EXCEPINFO.
        /// </summary>
        void AddError([In, MarshalAs(UnmanagedType.LPWStr)] string propertyName, [In] EXCEPINFO exceptionInfo);
    }
}
