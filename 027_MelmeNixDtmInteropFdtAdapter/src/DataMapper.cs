/*
 * Looks up an assembly's file path in the global assembly cache through fusion.dll. It creates an
 * IAssemblyCache and asks QueryAssemblyInfo to fill a path buffer held in an AssemblyInfo struct,
 * which is passed by reference. A negative HRESULT from the query yields null.
 */
using System;
using System.Runtime.InteropServices;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    public static partial class DataMapper
    {
        [DllImport("fusion.dll", EntryPoint = "CreateAssemblyCache")]
        private static extern int CreateAssemblyCache(out IAssemblyCache assemblyCache, int reserved);

        /// <summary>
        /// The name is a display name of the kind the assembly cache accepts.
        /// </summary>
        public static string GetAssemblyPath(string name)
        {
            if (name == null)
            {
                throw new ArgumentNullException("");
            }

            var assemblyInfo = new AssemblyInfo();
            // The buffer length is in characters and tells the native call how much room the path
            // buffer has.
            assemblyInfo.PathBufferLength = 1024;
            // A string of 1024 null characters serves as the writable path buffer that is
            // marshalled to native code.
            assemblyInfo.CurrentAssemblyPath = new string('\0', assemblyInfo.PathBufferLength);

            IAssemblyCache assemblyCache;
            // The interface is queried only when cache creation returns a non-negative HRESULT.
            if (CreateAssemblyCache(out assemblyCache, 0) >= 0 && assemblyCache.QueryAssemblyInfo(0, name, ref assemblyInfo) < 0)
            {
                return null;
            }

            return assemblyInfo.CurrentAssemblyPath;
        }

        /// <summary>
        /// Interface methods are bound by vtable slot order, so their declaration order has to
        /// match the native interface.
        /// </summary>
        [ComImport]
        [Guid("e707dcde-d1cd-11d2-bab9-00c04f8eceae")]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
        private interface IAssemblyCache
        {
            /// <summary>
            /// This method is declared only so that QueryAssemblyInfo takes the second vtable slot.
            /// Nothing here calls it.
            /// </summary>
            void UninstallAssembly();

            /// <summary>
            /// PreserveSig returns the raw HRESULT as an int instead of turning failures into
            /// exceptions.
            /// </summary>
            [PreserveSig]
            int QueryAssemblyInfo(int flags, [MarshalAs(UnmanagedType.LPWStr)] string assemblyName, ref AssemblyInfo assemblyInfo);
        }

        /// <summary>
        /// The field order and types of this struct set its marshalled layout, which the native
        /// call reads and writes.
        /// </summary>
        private struct AssemblyInfo
        {
            public int Size;
            public int Flags;
            public long AssemblySizeInKB;
            [MarshalAs(UnmanagedType.LPWStr)]
            public string CurrentAssemblyPath;
            public int PathBufferLength;
        }
    }
}
