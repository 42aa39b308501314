/*
 * Declares the COM IPersistPropertyBag contract, so managed code can have a COM object initialize,
 * load or save its state through a property bag.
 */
namespace MelmeNix.Interop
{
    using System;
    using System.Runtime.InteropServices;

    [ComImport]
    [Guid("37D84F60-42CB-11CE-8135-00AA004BB851")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComVisible(false)]
    public interface UCOMIPersistPropertyBag : UCOMIPersist
    {
        /// <summary>
        /// Redeclared with new so that GetClassID keeps its vtable slot ahead of InitNew, Load and
        /// Save.
        /// </summary>
        new void GetClassID(out Guid pClassID);

        void InitNew();

        void Load([In, MarshalAs(UnmanagedType.Interface)] UCOMIPropertyBag pPropBag, [In, MarshalAs(UnmanagedType.Interface)] UCOMIErrorLog pErrorLog);

        void Save([In, MarshalAs(UnmanagedType.Interface)] UCOMIPropertyBag pPropBag, [In, MarshalAs(UnmanagedType.Bool)] bool fClearDirty, [In, MarshalAs(UnmanagedType.Bool)] bool fSaveAllProperties);
    }
}
