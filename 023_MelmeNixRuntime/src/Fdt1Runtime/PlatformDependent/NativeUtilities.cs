/*
 * Wraps a native helper library that creates COM objects and synchronizing wrappers, choosing at
 * each call between its 32-bit and 64-bit build by checking EnvironmentHelper.Is64BitProcess. Each
 * public method follows the same path: it calls the matching P/Invoke entry point, turns the
 * returned HRESULT into an exception with Marshal.ThrowExceptionForHR, then casts or initializes
 * the returned IUnknown and wraps any failure in a RuntimeFrameException. The synchronizer
 * factories hand the caller's container or communication object to the new wrapper through
 * ISynchronizer.Init. ReleaseDtmCallbackSynchronizer disposes and releases wrappers. The class
 * keeps no fields.
 */
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using System;
using System.Globalization;
using System.Runtime.InteropServices;

namespace MelmeNix.Runtime.Fdt1Runtime.PlatformDependent
{
    /// <summary>
    /// Utilities for invoking native methods.
    /// </summary>
    internal class NativeUtilities
    {
        /// <summary>
        /// The flags passed to the native Init method.
        /// </summary>
        private const int InitFlags = 3;

        /// <summary>
        /// Each native entry point is declared twice, once against the 32-bit library and once
        /// against the x64 library with an X64 suffix on the managed name. P/Invoke binds a library
        /// only when one of its methods is first called, so a process needs only the build that
        /// matches its bitness. Every export returns an HRESULT as int, and here the flags value is
        /// marshalled as an unsigned 32-bit integer.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "Init", CallingConvention = CallingConvention.StdCall)]
        private static extern int InitDll([MarshalAs(UnmanagedType.U4)] int flags);

        /// <summary>
        /// The x64 twin of InitDll, with the same export name, used when the process is 64-bit.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "Init", CallingConvention = CallingConvention.StdCall)]
        private static extern int InitDllX64([MarshalAs(UnmanagedType.U4)] int flags);

        /// <summary>
        /// These factory exports take no input and return the new object as IUnknown through an out
        /// parameter, which the runtime surfaces as a runtime callable wrapper typed as object.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateDtmCallbackSynchronizer", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateDtmCallbackSynchronizer([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateDtmCallbackSynchronizerInThread", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateDtmCallbackSynchronizerInThread([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateFdtCommunicationSynchronizer", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateFdtCommunicationSynchronizer([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateComVariantFormatter", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateComVariantFormatter([MarshalAs(UnmanagedType.IUnknown)] out object o);

        /// <summary>
        /// This export and the two string-taking exports that follow receive a string marshalled as
        /// a BSTR ahead of the out IUnknown. The managed methods that call them pass the argument
        /// through unchecked.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateComObject", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateComObject([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateDtmCallbackSynchronizerWithCustomWrapper", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateDtmCallbackSynchronizerWithCustomWrapper([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateComObjectInThread", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateComObjectInThread([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        /// <summary>
        /// Takes a class id string rather than a ProgId, and CreateFdt1SurrogateController forwards
        /// its clsid argument to it unchanged.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", EntryPoint = "CreateFdt1SurrogateController", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateFdt1SurrogateController([MarshalAs(UnmanagedType.BStr)] string clsid, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        /// <summary>
        /// The x64 declarations mirror the 32-bit ones export for export, only listed in a
        /// different order. Each public method calls the pair whose names match.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateDtmCallbackSynchronizer", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateDtmCallbackSynchronizerX64([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateDtmCallbackSynchronizerInThread", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateDtmCallbackSynchronizerInThreadX64([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateFdtCommunicationSynchronizer", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateFdtCommunicationSynchronizerX64([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateComVariantFormatter", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateComVariantFormatterX64([MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateFdt1SurrogateController", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateFdt1SurrogateControllerX64([MarshalAs(UnmanagedType.BStr)] string clsid, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateComObject", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateComObjectX64([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateDtmCallbackSynchronizerWithCustomWrapper", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateDtmCallbackSynchronizerWithCustomWrapperX64([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", EntryPoint = "CreateComObjectInThread", CallingConvention = CallingConvention.StdCall)]
        private static extern int CreateComObjectInThreadX64([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object o);

        /// <summary> 
        /// Initialize the RuntimeFrame.NativeUtilities.dll and RuntimeFrame.NativeUtilities.x64.dll.
        /// This method should be called prior to any other methods in the dll.
        /// </summary>
        public static void Init()
        {
            // The try covers both the native call and the HRESULT check. A missing or
            // wrong-bitness library (DllNotFoundException, EntryPointNotFoundException,
            // BadImageFormatException) and a failing HRESULT therefore surface as the same
            // RuntimeFrameException, with the original kept as the inner exception.
            try
            {
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = InitDllX64(InitFlags);
                    // ThrowExceptionForHR throws only for failure codes, which are negative
                    // HRESULTs. Zero and other success codes return normally, so Init counts them
                    // all as success.
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = InitDll(InitFlags);
                    Marshal.ThrowExceptionForHR(ret);
                }
            }
            catch (Exception ex)
            {
                // Here and in every wrap below, the first argument is null, so no source object is
                // attached to the exception.
                throw new RuntimeFrameException(null, "Could not initialize the NativeUtilities dll.", ex);
            }
        }

        /// <summary>
        /// Creates an smart wrapper for the specified implement instance of <see cref="Ralronex.Fdt100.IFdtContainer"/>.
        /// </summary>
        /// <param name="fdtContainer">The specified implement instance of <see cref="Ralronex.Fdt100.IFdtContainer"/>.</param>
        /// <returns>The smart wrapper which implement <see cref="Ralronex.Fdt100.IFdtContainer"/>. Return null if specified fdtContainer instance is null.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.RuntimeFrameException">
        /// Create Callback Synchronizer COM object failed.
        /// </exception>
        /// <exception cref="MelmeNix.Runtime.Exceptions.COMEnvironmentBrokenException">
        /// The created object does not implement <see cref="Ralronex.Fdt100.IFdtContainer"/>.
        /// </exception>
        public static Ralronex.Fdt100.IFdtContainer CreateDtmCallbackSynchronizer(Ralronex.Fdt100.IFdtContainer fdtContainer)
        {
            // A null container returns before any native call, so no wrapper is created and
            // callers must handle a null result.
            if (fdtContainer == null)
            {
                return null;
            }

            // Declared outside the try so the object returned by the native call is still in scope
            // for the interface check after the catch block.
            object syncObj;
            Ralronex.Fdt100.IFdtContainer synchronizer;

            try
            {
                global::Interop.NativeUtilities.ISynchronizer nativeSync;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = CreateDtmCallbackSynchronizerX64(out syncObj);
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = CreateDtmCallbackSynchronizer(out syncObj);
                    Marshal.ThrowExceptionForHR(ret);
                }
                // The direct cast throws InvalidCastException if the native object lacks
                // ISynchronizer. Because the cast sits inside the try, that failure becomes a
                // RuntimeFrameException rather than a COMEnvironmentBrokenException.
                nativeSync = (global::Interop.NativeUtilities.ISynchronizer)syncObj;
                // Init gives the caller's container to the wrapper before the wrapper is returned
                // to stand in for it. An exception from Init is wrapped like a creation failure.
                nativeSync.Init(fdtContainer);
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(null, "Create DTM callback synchronizer COM object failed.", ex);
            }

            // The as cast checks a second interface on the same native object. It runs outside the
            // try, so a missing IFdtContainer is reported as COMEnvironmentBrokenException instead
            // of being wrapped.
            synchronizer = syncObj as Ralronex.Fdt100.IFdtContainer;
            if (synchronizer == null)
            {
                // The resource text is formatted with the component label "(Fdt100 Component) ".
                // The GUID string passed to the exception is the same constant the in-thread
                // variant uses.
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.COMEnvironmentBrokenException, "(Fdt100 Component) ");
                throw new COMEnvironmentBrokenException(null, "Fdt100 Component", message, string.Empty, "{036D1487-387B-11D4-86E1-00E0987270B9}");
            }

            return synchronizer;
        }

        /// <summary>
        /// Creates an smart wrapper for the specified implement instance of <see cref="Ralronex.Fdt100.IFdtContainer"/>.
        /// The smart wrapper should create in a STA thread.
        /// </summary>
        /// <param name="fdtContainer">The specified implement instance of <see cref="Ralronex.Fdt100.IFdtContainer"/>.</param>
        /// <returns>The smart wrapper which implement <see cref="Ralronex.Fdt100.IFdtContainer"/>. Return null if specified fdtContainer instance is null.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.RuntimeFrameException">
        /// Create Callback Synchronizer COM object failed.
        /// </exception>
        /// <exception cref="MelmeNix.Runtime.Exceptions.COMEnvironmentBrokenException">
        /// The created object does not implement <see cref="Ralronex.Fdt100.IFdtContainer"/>.
        /// </exception>
        public static Ralronex.Fdt100.IFdtContainer CreateDtmCallbackSynchronizerInThread(Ralronex.Fdt100.IFdtContainer fdtContainer)
        {
            // The apartment check runs before the null check. A call from any thread whose
            // apartment state is not STA therefore throws even when fdtContainer is null, and no
            // native call is made.
            if (System.Threading.Thread.CurrentThread.GetApartmentState() != System.Threading.ApartmentState.STA)
            {
                // Thrown outside the try, so this InvalidOperationException reaches the caller as
                // is and is not wrapped in RuntimeFrameException.
                throw new InvalidOperationException("The method CreateDtmCallbackSynchronizerInThread could only be invoked in a STA thread." +
                  "To use it in a normal working thread, please try the method CreateDtmCallbackSynchronizer instead.");
            }

            if (fdtContainer == null)
            {
                return null;
            }

            object syncObj;
            Ralronex.Fdt100.IFdtContainer synchronizer;

            try
            {
                global::Interop.NativeUtilities.ISynchronizer nativeSync;
                // Apart from the STA requirement and the exception text, this body matches
                // CreateDtmCallbackSynchronizer, except that it calls the InThread exports.
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = CreateDtmCallbackSynchronizerInThreadX64(out syncObj);
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = CreateDtmCallbackSynchronizerInThread(out syncObj);
                    Marshal.ThrowExceptionForHR(ret);
                }
                // As in the non-thread variant, a missing ISynchronizer ends as
                // RuntimeFrameException, while a missing IFdtContainer further down ends as
                // COMEnvironmentBrokenException.
                nativeSync = (global::Interop.NativeUtilities.ISynchronizer)syncObj;
                nativeSync.Init(fdtContainer);
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(null, "Create DTM callback synchronizer COM object in current thread failed.", ex);
            }

            synchronizer = syncObj as Ralronex.Fdt100.IFdtContainer;
            if (synchronizer == null)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.COMEnvironmentBrokenException, "(Fdt100 Component) ");
                throw new COMEnvironmentBrokenException(null, "Fdt100 Component", message, string.Empty, "{036D1487-387B-11D4-86E1-00E0987270B9}");
            }

            return synchronizer;
        }

        /// <summary>
        /// Releases the instance of <see cref="Ralronex.Fdt100.IFdtContainer"/> instance which is created by <see cref="NativeUtilities.CreateDtmCallbackSynchronizer"/>
        /// and <see cref="NativeUtilities.CreateDtmCallbackSynchronizerInThread"/> methods.
        /// </summary>
        /// <param name="fdtContainer">The instance of <see cref="Ralronex.Fdt100.IFdtContainer"/>.</param>
        public static void ReleaseDtmCallbackSynchronizer(Ralronex.Fdt100.IFdtContainer fdtContainer)
        {
            // The as cast makes the method do nothing for null and for any container that does not
            // expose ISynchronizer. It can therefore be called with a container that was never
            // wrapped.
            var synchronizer = fdtContainer as global::Interop.NativeUtilities.ISynchronizer;
            if (synchronizer != null)
            {
                // Dispose is called through the interface while the reference is still live.
                // ComObjectHelper.ReleaseComObject comes afterwards, so the call is not made on a
                // reference that has already been handed back.
                synchronizer.Dispose();
                ComObjectHelper.ReleaseComObject(synchronizer);
            }
        }

        /// <summary>
        /// Creates an smart wrapper for the specified implement instance of <see cref="Ralronex.Fdt100.IFdtCommunication"/>.
        /// </summary>
        /// <param name="fdtCommunication">The specified implement instance of <see cref="Ralronex.Fdt100.IFdtCommunication"/>.</param>
        /// <returns>The smart wrapper which implement <see cref="Ralronex.Fdt100.IFdtCommunication"/>.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.RuntimeFrameException">
        /// Create Callback Synchronizer COM object failed.
        /// </exception>
        public static Ralronex.Fdt100.IFdtCommunication CreateFdtCommunicationSynchronizer(Ralronex.Fdt100.IFdtCommunication fdtCommunication)
        {
            // As with the container factories, null input returns null without touching native
            // code.
            if (fdtCommunication == null)
            {
                return null;
            }

            // Unlike the container factories, everything here, including the final cast, sits
            // inside one try. A failing HRESULT, a missing ISynchronizer or a missing
            // IFdtCommunication all come out as RuntimeFrameException, and this method never
            // throws COMEnvironmentBrokenException.
            try
            {
                object syncObj;

                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = CreateFdtCommunicationSynchronizerX64(out syncObj);
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = CreateFdtCommunicationSynchronizer(out syncObj);
                    Marshal.ThrowExceptionForHR(ret);
                }

                var nativeSync = (global::Interop.NativeUtilities.ISynchronizer)syncObj;
                nativeSync.Init(fdtCommunication);
                // A direct cast rather than as, so an object lacking IFdtCommunication throws
                // InvalidCastException, which is then wrapped, instead of the method returning
                // null.
                return (Ralronex.Fdt100.IFdtCommunication)syncObj;
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(null, "Create Communication callback synchronizer COM object failed.", ex);
            }
        }

        /// <summary>
        /// Creates an instance of <see cref="global::Interop.NativeUtilities.IComVariantFormatter"/>.
        /// </summary>
        /// <returns>The instance of <see cref="global::Interop.NativeUtilities.IComVariantFormatter"/>.</returns>
        public static global::Interop.NativeUtilities.IComVariantFormatter CreateComVariantFormatter()
        {
            // Takes no input. The try wraps load failures, failing HRESULTs, and a returned object
            // that lacks IComVariantFormatter in one RuntimeFrameException.
            try
            {
                object o;

                if (EnvironmentHelper.Is64BitProcess)
                {
                    int hr = CreateComVariantFormatterX64(out o);
                    Marshal.ThrowExceptionForHR(hr);
                }
                else
                {
                    int hr = CreateComVariantFormatter(out o);
                    Marshal.ThrowExceptionForHR(hr);
                }

                // Nothing is cached on the managed side, and every call goes back to the native
                // factory export.
                return (global::Interop.NativeUtilities.IComVariantFormatter)o;
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(null, "Create Variant Formatter COM object failed.", ex);
            }
        }

        /// <summary>
        /// Creates an instance of <see cref="global::Interop.NativeUtilities.IFdt1SurrogateController"/>.
        /// </summary>
        /// <param name="clsid">The class id of the COM object.</param>
        /// <returns>The instance of <see cref="global::Interop.NativeUtilities.IFdt1SurrogateController"/>.</returns>
        public static global::Interop.NativeUtilities.IFdt1SurrogateController CreateFdt1SurrogateController(string clsid)
        {
            // The clsid is not validated here. Null or malformed values reach the native export,
            // and any failure HRESULT it reports is wrapped below.
            try
            {
                object o;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int hr = CreateFdt1SurrogateControllerX64(clsid, out o);
                    Marshal.ThrowExceptionForHR(hr);
                }
                else
                {
                    int hr = CreateFdt1SurrogateController(clsid, out o);
                    Marshal.ThrowExceptionForHR(hr);
                }

                // If the object lacks IFdt1SurrogateController, this cast throws
                // InvalidCastException, which the catch turns into a RuntimeFrameException.
                return (global::Interop.NativeUtilities.IFdt1SurrogateController)o;
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(null, "Create Fdt1SurrogateController COM object failed.", ex);
            }
        }

        /// <summary>
        /// Creates a COM object which is identified by the specified Proge Id.
        /// </summary>
        /// <param name="progId">The Proge Id of a COM object.</param>
        /// <returns>A reference to the created COM object.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.RuntimeFrameException">
        /// Create COM object failed.
        /// </exception>
        public static object CreateComObject(string progId)
        {
            // Unlike LocalComFactory and SurrogateComFactory, this method does not check progId
            // for null or empty. The outcome rests on the native export's HRESULT.
            try
            {
                object o;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = CreateComObjectX64(progId, out o);
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = CreateComObject(progId, out o);
                    Marshal.ThrowExceptionForHR(ret);
                }

                // Returned as plain object with no interface check, so the caller must cast it to
                // whatever it needs.
                return o;
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(null, "Create COM object failed.", ex);
            }
        }

        /// <summary>
        /// Creates callback synchronizer with specified wrapper.
        /// </summary>
        /// <param name="progId">The ProgId of the wrapper</param>
        /// <returns>The created object.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.RuntimeFrameException">
        /// Create COM object failed.
        /// </exception>
        public static object CreateDtmCallbackSynchronizerWithCustomWrapper(string progId)
        {
            // Same shape as CreateComObject, but it calls the CustomWrapper export. Unlike the
            // other synchronizer factories, it takes no container and calls no ISynchronizer.Init,
            // so the raw object is returned as created.
            try
            {
                object o;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = CreateDtmCallbackSynchronizerWithCustomWrapperX64(progId, out o);
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = CreateDtmCallbackSynchronizerWithCustomWrapper(progId, out o);
                    Marshal.ThrowExceptionForHR(ret);
                }

                return o;
            }
            catch (Exception ex)
            {
                // The message is the same text CreateComObject uses, so only the inner exception
                // tells the two failures apart.
                throw new RuntimeFrameException(null, "Create COM object failed.", ex);
            }
        }

        /// <summary>
        /// Creates a COM object in current STA thread which is identified by the specified Proge Id.
        /// </summary>
        /// <param name="progId">The Proge Id of a COM object.</param>
        /// <returns>A reference to the created COM object.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.RuntimeFrameException">
        /// Create COM object frailed.
        /// </exception>
        /// <exception cref="System.InvalidOperationException">
        /// The method CreateComObjectInThread could only be invoked in a STA thread.
        /// </exception>
        public static object CreateComObjectInThread(string progId)
        {
            // The STA check runs before the try, so its InvalidOperationException reaches the
            // caller unwrapped and no native call is made.
            if (System.Threading.Thread.CurrentThread.GetApartmentState() != System.Threading.ApartmentState.STA)
            {
                throw new InvalidOperationException("The method CreateComObjectInThread could only be invoked in a STA thread." +
                  "To use it in a normal working thread, please try the method CreateComObject instead.");
            }

            try
            {
                object o;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    int ret = CreateComObjectInThreadX64(progId, out o);
                    Marshal.ThrowExceptionForHR(ret);
                }
                else
                {
                    int ret = CreateComObjectInThread(progId, out o);
                    Marshal.ThrowExceptionForHR(ret);
                }

                return o;
            }
            catch (Exception ex)
            {
                // Wraps load failures and failing HRESULTs from the InThread exports. The message
                // differs from CreateComObject's, so the two paths can be told apart.
                throw new RuntimeFrameException(null, "Create COM object in thread failed.", ex);
            }
        }
    }
}
