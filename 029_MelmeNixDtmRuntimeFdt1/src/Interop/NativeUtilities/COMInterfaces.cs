/*
 * Declares COM interfaces imported by GUID whose members have no managed body, so the runtime
 * routes each call through COM interop. None sets an InterfaceType attribute, so each defaults to
 * a dual interface, and every member carries a DispId for late-bound calls.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Interop.NativeUtilities
{
    [ComImport, Guid("18D37173-63E9-4A2B-820B-B219C2185636")]
    public interface IComVariantFormatter
    {
        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT, the stream goes over as a plain
        /// IUnknown, and the VARIANT type code comes back through the out parameter.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SerializeVariant(
         [In, MarshalAs(UnmanagedType.Struct)] object value,
         [In, MarshalAs(UnmanagedType.IUnknown)] object stream,
         out ushort variantType);

        /// <summary>
        /// Takes the stream and a ushort type code of the same form that SerializeVariant reports,
        /// and returns the VARIANT converted back to a managed object.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        Object DeserializeVariant(
             [MarshalAs(UnmanagedType.IUnknown)]
            object stream, [In]
            ushort variantType);

    }

    [ComImport, Guid("28676F40-3096-4327-9EE7-DD5CDF8C19A1")]
    public interface ICustomWrapper
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Init([In, MarshalAs(UnmanagedType.IUnknown)] object InnerObject);
    }

    [ComImport, Guid("27929B93-1455-415F-A5DB-3BE4143B3237")]
    public interface ISynchronizer
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Init([In, MarshalAs(UnmanagedType.IUnknown)] object pUnkInner);
    }

    [ComImport, Guid("55A88EC4-6A4D-40E0-9792-23C88D02F406")]
    public interface IFdtUiHost
    {
        [DispId(1)]
        object FdtActiveXControl
        {
            [DispId(1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IUnknown)]
            get;
        }

        /// <summary>
        /// The handle comes back as a 32-bit int, not as an IntPtr.
        /// </summary>
        [DispId(2)]
        int HostHwnd
        {
            [DispId(2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }
    }

}
