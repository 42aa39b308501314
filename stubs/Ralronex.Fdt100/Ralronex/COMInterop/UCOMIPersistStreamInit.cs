// Stand-in for the COM interop declarations Ralronex.COMInterop: the COM interface IPersistStreamInit.
using System;
using System.Runtime.InteropServices;

namespace Ralronex.COMInterop
{
    /// <summary>
    /// COM interop declaration of IPersistStreamInit. IsDirty returns its HRESULT: 0 means changed,
    /// 1 means unchanged.
    /// </summary>
    [ComImport, Guid("7FD52380-4E07-101B-AE2D-08002B2EC713"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface UCOMIPersistStreamInit : UCOMIPersist
    {
        new void GetClassID(out Guid pClassID);

        [PreserveSig]
        int IsDirty();

        void Load([In, MarshalAs(UnmanagedType.Interface)] UCOMIStream pStm);

        void Save([In, MarshalAs(UnmanagedType.Interface)] UCOMIStream pStm, [In, MarshalAs(UnmanagedType.Bool)] bool fClearDirty);

        void GetSizeMax(out long pCbSize);

        void InitNew();
    }
}
