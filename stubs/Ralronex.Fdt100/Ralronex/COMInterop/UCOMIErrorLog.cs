// Stand-in for the COM interop declarations Ralronex.COMInterop: the COM interface IErrorLog.
using System.Runtime.InteropServices;

namespace Ralronex.COMInterop
{
    [ComImport, Guid("3127CA40-446E-11CE-8135-00AA004BB851"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface UCOMIErrorLog
    {
        void AddError([In, MarshalAs(UnmanagedType.LPWStr)] string propertyName, [In] EXCEPINFO exceptionInfo);
    }
}
