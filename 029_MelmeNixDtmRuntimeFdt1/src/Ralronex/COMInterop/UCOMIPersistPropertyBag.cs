using System;
using System.Runtime.InteropServices;

namespace Ralronex.COMInterop
{
    /// <summary>
    /// Provides methods that allow an object to be initialized from, or to save its contents to, a PropertyBag.
    /// </summary>
    [ComImport, Guid("37D84F60-42CB-11CE-8135-00AA004BB851"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface UCOMIPersistPropertyBag : UCOMIPersist
    {
        new void GetClassID(out Guid pClassID);

        /// <summary>
        /// This is the standard COM IPersistPropertyBag, and the GUID must stay unchanged. Method
        /// order must match the vtable after the inherited UCOMIPersist members.
        /// </summary>
        void InitNew();

        void Load([In, MarshalAs(UnmanagedType.Interface)] UCOMIPropertyBag pPropBag,
                               [In, MarshalAs(UnmanagedType.Interface)] UCOMIErrorLog pErrorLog);

        void Save([In, MarshalAs(UnmanagedType.Interface)] UCOMIPropertyBag pPropBag,
                               [In, MarshalAs(UnmanagedType.Bool)] bool fClearDirty,
                               [In, MarshalAs(UnmanagedType.Bool)] bool fSaveAllProperties);
    }
}
