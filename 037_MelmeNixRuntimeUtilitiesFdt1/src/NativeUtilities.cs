/*
 * Creates COM helper objects through a native utilities library: callback and communication
 * synchronizers, a variant formatter, surrogate controllers and plain COM objects. Each creator
 * calls the same export in either the 32-bit or the x64 DLL, chosen by
 * EnvironmentHelper.Is64BitProcess. It turns a failing HRESULT into an exception with
 * Marshal.ThrowExceptionForHR and rewraps whatever is thrown as RuntimeFrameException. The
 * synchronizer creators then Init the returned object with the interface to wrap and hand it back
 * cast to that interface. On Unix several creators skip the native DLL. GetTypeFromProgID and
 * LoadableTypes resolve a ProgID to a managed type through the loaded assemblies and the registry.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.Threading;
using Fdt100 = Ralronex.Fdt100;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.Utilities.Fdt1
{
    /// <summary>
    /// Provides native methods used from the FDT framework.
    /// </summary>
    public class NativeUtilities
    {
        #region P/Invokes

        /// <summary>
        /// Each export is declared twice, once per DLL. P/Invoke binds a DLL on its first call, so
        /// the process only needs the DLL whose variant the Is64BitProcess branch actually calls.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "Init")]
        private static extern Int32 NativeUtilities_Init32([MarshalAs(UnmanagedType.U4)] Int32 apartmentType);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "Init")]
        private static extern Int32 NativeUtilities_Init64([MarshalAs(UnmanagedType.U4)] Int32 apartmentType);

        /// <summary>
        /// The Int32 result is an HRESULT, and the out parameter is marshalled from an IUnknown
        /// pointer into a managed COM object.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateDtmCallbackSynchronizer")]
        private static extern Int32 CreateDtmCallbackSynchronizer32([MarshalAs(UnmanagedType.IUnknown)] out object synchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateDtmCallbackSynchronizerInThread")]
        private static extern Int32 CreateDtmCallbackSynchronizerInThread32([MarshalAs(UnmanagedType.IUnknown)] out object synchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateFdtCommunicationSynchronizer")]
        private static extern Int32 CreateFdtCommunicationSynchronizer32([MarshalAs(UnmanagedType.IUnknown)] out object synchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateComVariantFormatter")]
        private static extern Int32 CreateComVariantFormatter32([MarshalAs(UnmanagedType.IUnknown)] out object variantFormatter);

        /// <summary>
        /// The ProgID string is passed to the native side as a BSTR.
        /// </summary>
        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateComObject")]
        private static extern Int32 CreateComObject32([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object apartmentObject);

        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateDtmCallbackSynchronizerWithCustomWrapper")]
        private static extern Int32 CreateDtmCallbackSynchronizerWithCustomWrapper32([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object dtmCallbackSynchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateComObjectInThread")]
        private static extern Int32 CreateComObjectInThread32([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object apartmentObject);

        [DllImport("RuntimeFrame.NativeUtilities.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateFdt1SurrogateController")]
        private static extern Int32 CreateFdt1SurrogateController32([MarshalAs(UnmanagedType.BStr)] string clsid, [MarshalAs(UnmanagedType.IUnknown)] out object surrogateController);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateDtmCallbackSynchronizer")]
        private static extern Int32 CreateDtmCallbackSynchronizer64([MarshalAs(UnmanagedType.IUnknown)] out object synchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateDtmCallbackSynchronizerInThread")]
        private static extern Int32 CreateDtmCallbackSynchronizerInThread64([MarshalAs(UnmanagedType.IUnknown)] out object synchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateFdtCommunicationSynchronizer")]
        private static extern Int32 CreateFdtCommunicationSynchronizer64([MarshalAs(UnmanagedType.IUnknown)] out object synchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateComVariantFormatter")]
        private static extern Int32 CreateComVariantFormatter64([MarshalAs(UnmanagedType.IUnknown)] out object variantFormatter);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateFdt1SurrogateController")]
        private static extern Int32 CreateFdt1SurrogateController64([MarshalAs(UnmanagedType.BStr)] string clsid, [MarshalAs(UnmanagedType.IUnknown)] out object surrogateController);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateComObject")]
        private static extern Int32 CreateComObject64([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object apartmentObject);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateDtmCallbackSynchronizerWithCustomWrapper")]
        private static extern Int32 CreateDtmCallbackSynchronizerWithCustomWrapper64([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object dtmCallbackSynchronizer);

        [DllImport("RuntimeFrame.NativeUtilities.x64.dll", CallingConvention = CallingConvention.StdCall, EntryPoint = "CreateComObjectInThread")]
        private static extern Int32 CreateComObjectInThread64([MarshalAs(UnmanagedType.BStr)] string progId, [MarshalAs(UnmanagedType.IUnknown)] out object apartmentObject);

        #endregion P/Invokes

        #region CREATORS

        /// <summary>
        /// Initializes the Native Utilities, must be the first call on them.
        /// </summary>
        public static void Init()
        {
            try
            {
                if (EnvironmentHelper.Is64BitProcess)
                {
                    // ThrowExceptionForHR throws only for failure HRESULTs (negative values), so
                    // success codes pass through silently.
                    Marshal.ThrowExceptionForHR(NativeUtilities_Init64(3));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(NativeUtilities_Init32(3));
                }
            }
            catch (Exception e)
            {
                // Any failure, including a DLL that cannot be loaded, reaches callers as
                // RuntimeFrameException with the original as inner exception.
                throw new RuntimeFrameException(null, "An exception occurred on creation of the FDT callback synchronizer", e);
            }
        }
        /// <summary>
        /// Creates an instance of a container callback synchronizer.
        /// </summary>
        /// <param name="fdtContainer">The original container to be synchronized.</param>
        /// <returns>The created container's callback synchronizer.</returns>
        public static Fdt100.IFdtContainer CreateDtmCallbackSynchronizer(Fdt100.IFdtContainer fdtContainer)
        {
            // A null container gives null back, so callers can pass an optional container straight
            // through.
            if (fdtContainer == null)
            {
                return null;
            }

            // On Unix the container itself is returned unwrapped, and
            // ReleaseDtmCallbackSynchronizer then does nothing unless that container itself
            // implements ISynchronizer.
            if (Environment.OSVersion.Platform == PlatformID.Unix)
            {
                // Mono: the native DLL is not there; the DTM calls the container itself.
                return fdtContainer;
            }

            object dtmCallbackSynchronizer;
            // Init runs inside the try as well, so a failure to attach the container is also
            // wrapped as RuntimeFrameException.
            try
            {
                if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateDtmCallbackSynchronizer64(out dtmCallbackSynchronizer));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateDtmCallbackSynchronizer32(out dtmCallbackSynchronizer));
                }

                ((Interop.NativeUtilities.ISynchronizer)dtmCallbackSynchronizer).Init(fdtContainer);
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of the DTM callback synchronizer", e);
            }

            // The native object must expose IFdtContainer as well as ISynchronizer. This check
            // sits after the try, so its COMEnvironmentBrokenException reaches callers unwrapped.
            Fdt100.IFdtContainer container = dtmCallbackSynchronizer as Fdt100.IFdtContainer;
            if (container == null)
            {
                string message = string.Format(CultureInfo.InvariantCulture, "Could not cast IFdtCallbackSynchronizer instance forwarding to {0}!", "IFdtContainer");
                throw new COMEnvironmentBrokenException(null, "Invalid ContainerSynchronizer instance for DTM COM communication.", message, string.Empty, "CreateDtmCallbackSynchronizer");
            }

            return container;
        }

        /// <summary>
        /// Creates an instance of a container callback synchronizer.
        /// </summary>
        /// <param name="fdtContainer">The original container to be synchronized.</param>
        /// <returns>The created container's callback synchronizer.</returns>
        public static Fdt100.IFdtContainer CreateDtmCallbackSynchronizerInThread(Fdt100.IFdtContainer fdtContainer)
        {
            // The STA check comes before the null check and outside the try, so calling from an
            // MTA thread throws InvalidOperationException even for a null container.
            if (Thread.CurrentThread.GetApartmentState() != ApartmentState.STA)
            {
                throw new InvalidOperationException("The thread this is called from must be in apartment state");
            }

            if (fdtContainer == null)
            {
                return null;
            }

            if (Environment.OSVersion.Platform == PlatformID.Unix)
            {
                // Mono: the native DLL is not there; the DTM calls the container itself.
                return fdtContainer;
            }

            // Same sequence as CreateDtmCallbackSynchronizer, only through the InThread export and
            // with its own wrapping message.
            object dtmCallbackSynchronizer;
            try
            {
                if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateDtmCallbackSynchronizerInThread64(out dtmCallbackSynchronizer));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateDtmCallbackSynchronizerInThread32(out dtmCallbackSynchronizer));
                }

                ((Interop.NativeUtilities.ISynchronizer)dtmCallbackSynchronizer).Init(fdtContainer);
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of the DTM callback synchronizer in apartment", e);
            }

            Fdt100.IFdtContainer container = dtmCallbackSynchronizer as Fdt100.IFdtContainer;
            if (container == null)
            {
                string message = string.Format(CultureInfo.InvariantCulture, "Could not cast IFdtCallbackSynchronizer instance forwarding to {0}!", "IFdtContainer");
                throw new COMEnvironmentBrokenException(null, "Invalid ContainerSynchronizer instance for DTM COM communication.", message, string.Empty, "CreateDtmCallbackSynchronizer");
            }

            return container;
        }

        /// <summary>
        /// Releases the given callback synchronizer.
        /// </summary>
        /// <param name="fdtContainer">The container to handle.</param>
        public static void ReleaseDtmCallbackSynchronizer(Fdt100.IFdtContainer fdtContainer)
        {
            // Only objects that implement ISynchronizer are released, and a null or plain
            // container is ignored. Dispose runs first, then the COM reference is handed to
            // ComObjectHelper.ReleaseComObject.
            Interop.NativeUtilities.ISynchronizer synchronizer = fdtContainer as Interop.NativeUtilities.ISynchronizer;
            if (synchronizer != null)
            {
                (synchronizer as IDisposable)?.Dispose();
                ComObjectHelper.ReleaseComObject(synchronizer);
            }
        }

        /// <summary>
        /// Creates a simple synchronization wrapper around the given communication interface.
        /// </summary>
        /// <param name="fdtCommunication">The communication interface to add synchronization to.</param>
        /// <returns>The synchronized communication implementation.</returns>
        public static Fdt100.IFdtCommunication CreateFdtCommunicationSynchronizer(Fdt100.IFdtCommunication fdtCommunication)
        {
            // Null in, null out, as with the container synchronizer.
            if (fdtCommunication == null)
            {
                return null;
            }

            if (Environment.OSVersion.Platform == PlatformID.Unix)
            {
                // Mono: the native DLL is not there; the DTM calls the communication itself.
                return fdtCommunication;
            }

            try
            {
                object fdtCommunicationSync;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateFdtCommunicationSynchronizer64(out fdtCommunicationSync));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateFdtCommunicationSynchronizer32(out fdtCommunicationSync));
                }

                ((Interop.NativeUtilities.ISynchronizer)fdtCommunicationSync).Init(fdtCommunication);
                // This direct cast lies inside the try, so an object lacking IFdtCommunication
                // ends as an InvalidCastException wrapped in RuntimeFrameException. The container
                // creators use an explicit check instead.
                return (Fdt100.IFdtCommunication)fdtCommunicationSync;
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of the FDT communication synchronizer", e);
            }
        }

        /// <summary>
        /// Creates a new Com VariantFormatter from the Native Utilities.
        /// </summary>
        /// <returns>The created variant formatter.</returns>
        public static Interop.NativeUtilities.IComVariantFormatter CreateComVariantFormatter()
        {
            try
            {
                object variantFormatter;
                // The result of every branch goes through the same cast below, so the managed
                // ComVariantFormatter must implement IComVariantFormatter.
                if (Environment.OSVersion.Platform == PlatformID.Unix)
                {
                    // Mono: the native DLL is not there; the managed stand-in of its formatter serves.
                    variantFormatter = new Interop.NativeUtilities.ComVariantFormatter();
                }
                else if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateComVariantFormatter64(out variantFormatter));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateComVariantFormatter32(out variantFormatter));
                }

                return (Interop.NativeUtilities.IComVariantFormatter)variantFormatter;
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of the 'Fdt.ComVariant.Library.VariantFormatter'", e);
            }
        }

        /// <summary>
        /// Creates a new Fdt1 Surrogate Controller from the Native Utilities.
        /// </summary>
        /// <param name="clsid">The clsid of a Fdt1 Surrogate Controller.</param>
        /// <returns>The created Fdt1 Surrogate Controller.</returns>
        public static Interop.NativeUtilities.IFdt1SurrogateController CreateFdt1SurrogateController(string clsid)
        {
            try
            {
                object surrogateController;
                // There is no Unix branch here: every call goes through the native export, with
                // the clsid string passed on as given.
                if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateFdt1SurrogateController64(clsid, out surrogateController));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateFdt1SurrogateController32(clsid, out surrogateController));
                }

                return (Interop.NativeUtilities.IFdt1SurrogateController)surrogateController;
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of the Fdt1 surrogate controller", e);
            }
        }

        /// <summary>
        /// Creates a COM object from the native utilities.
        /// </summary>
        /// <param name="progId">User friendly ProgId of this COM object to be created.</param>
        /// <returns>A fresh instance of the COM object.</returns>
        public static object CreateComObject(string progId)
        {
            try
            {
                object unknown;
                // On Unix a ProgID with no resolvable type throws COMException, which the catch
                // wraps like any native failure.
                if (Environment.OSVersion.Platform == PlatformID.Unix)
                {
                    // Mono: the native DLL is not there; the class found for the ProgID is created here.
                    unknown = Activator.CreateInstance(GetTypeFromProgID(progId) ?? throw new COMException("Unable to create a COM instance for prog-Id: " + progId));
                }
                else if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateComObject64(progId, out unknown));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateComObject32(progId, out unknown));
                }

                return unknown;
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of a COM object from the native utilities.", e);
            }
        }

        /// <summary>
        /// Creates a CallbackSynchronizer with a ProgId string specified wrapper.
        /// </summary>
        /// <param name="progId">User friendly ProgId of the respective custom CallbackSynchronizer COM wrapper.</param>
        /// <returns>A fresh instance of the COM object.</returns>
        public static object CreateDtmCallbackSynchronizerWithCustomWrapper(string progId)
        {
            // Unlike the other synchronizer creators, nothing is initialised or cast here: the raw
            // object is returned, and there is no Unix branch.
            try
            {
                object unknown;
                if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateDtmCallbackSynchronizerWithCustomWrapper64(progId, out unknown));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateDtmCallbackSynchronizerWithCustomWrapper32(progId, out unknown));
                }

                return unknown;
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of a COM object from the native utilities.", e);
            }
        }

        /// <summary>
        /// Creates a COM object from the native utilities.
        /// </summary>
        /// <param name="progId">User friendly ProgId of this COM object to be created.</param>
        /// <returns>A fresh instance of the COM object.</returns>
        public static object CreateComObjectInThread(string progId)
        {
            // As in CreateDtmCallbackSynchronizerInThread, the STA check throws before and outside
            // the try, so this exception is not wrapped.
            if (Thread.CurrentThread.GetApartmentState() != ApartmentState.STA)
            {
                throw new InvalidOperationException("The thread this is called from must be in apartment state");
            }

            try
            {
                object unknown;
                if (Environment.OSVersion.Platform == PlatformID.Unix)
                {
                    // Mono: the native DLL is not there; the class found for the ProgID is created here.
                    unknown = Activator.CreateInstance(GetTypeFromProgID(progId) ?? throw new COMException("Unable to create a COM instance for prog-Id: " + progId));
                }
                else if (EnvironmentHelper.Is64BitProcess)
                {
                    Marshal.ThrowExceptionForHR(CreateComObjectInThread64(progId, out unknown));
                }
                else
                {
                    Marshal.ThrowExceptionForHR(CreateComObjectInThread32(progId, out unknown));
                }

                return unknown;
            }
            catch (Exception e)
            {
                throw new RuntimeFrameException(null, "An exception occurred on creation of a COM object from the native utilities.", e);
            }
        }

        /// <summary>
        /// The class that stands for a ProgID. There is no COM under Mono: a class of the program whose ProgId attribute
        /// or full name fits, else the class that the registry names for the ProgID's CLSID as a .NET COM registration
        /// does (InprocServer32 values Class and CodeBase), else the COM class (Windows only; null elsewhere).
        /// </summary>
        public static Type GetTypeFromProgID(string progId)
        {
            // First searches the loadable types of every loaded assembly, in load order, for one
            // whose full name or ProgId attribute equals progId. For example, "A.B" matches a
            // public class named A.B or one marked [ProgId("A.B")].
            var type = AppDomain.CurrentDomain.GetAssemblies().SelectMany(LoadableTypes).FirstOrDefault(t => t.FullName == progId || (Attribute.GetCustomAttribute(t, typeof(ProgIdAttribute)) as ProgIdAttribute)?.Value == progId);
            // a 64-bit process sees 32-bit registrations below Wow6432Node, as the FDT category manager reads them
            var classes = type != null || string.IsNullOrEmpty(progId) ? null : EnvironmentHelper.Is64BitProcess ? Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Wow6432Node\Classes") : Registry.ClassesRoot;
            // The nested lookup reads the default value of <progId>\CLSID and opens
            // CLSID\<clsid>\InprocServer32 under the same root. A missing key along the way leaves
            // server null.
            using (var server = classes?.OpenSubKey(@"CLSID\" + (classes.OpenSubKey(progId + @"\CLSID")?.GetValue(null) as string) + @"\InprocServer32"))
            {
                // CodeBase holds a file URI, which Uri.LocalPath turns into a path for
                // Assembly.LoadFrom.
                var codeBase = server?.GetValue("CodeBase") as string;
                // Precedence: a loaded type first, then the registered managed class, then
                // Type.GetTypeFromProgID on Windows NT, else null. GetType is called with
                // throwOnError true, so a wrong Class value throws instead of returning null.
                return type ?? (codeBase != null ? Assembly.LoadFrom(new Uri(codeBase).LocalPath).GetType((string)server.GetValue("Class"), true) : Environment.OSVersion.Platform == PlatformID.Win32NT ? Type.GetTypeFromProgID(progId) : null);
            }
        }

        /// <summary>
        /// Feeds the assembly scan so that one unreadable assembly does not stop the whole search.
        /// </summary>
        private static IEnumerable<Type> LoadableTypes(Assembly assembly)
        {
            try
            {
                // Dynamic assemblies are skipped because GetExportedTypes is not supported on
                // them.
                return assembly.IsDynamic ? Type.EmptyTypes : assembly.GetExportedTypes();
            }
            catch (ReflectionTypeLoadException e)
            {
                // ReflectionTypeLoadException carries the types that did load alongside null
                // entries for those that failed, and the nulls are dropped.
                return e.Types.Where(t => t != null);
            }
            catch (System.IO.IOException)
            {
                // An IOException, such as a missing dependent file, drops the whole assembly from
                // the search.
                return Type.EmptyTypes;
            }
        }

        #endregion CREATORS
    }
}
