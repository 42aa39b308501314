/*
 * Runs as a remoting object (MarshalByRefObject) called from the main AppDomain, loading DTM
 * components through an interaction manager and returning marshaller wrappers that can cross the
 * domain boundary. Initialize has to run first: it creates the interaction manager and, where WPF
 * is present, a WPF Application. Each Create…Marshaller method loads a component from its class
 * reference, returns the resolved root path through the ref parameter and wraps the loaded object.
 * CreateClientWindow builds a native child window around a WpfHost for a UI control and keeps the
 * host in _hosts until Close disposes it. Dispose releases the interaction manager and a
 * third-party message window.
 */
using AppDomainExtension.Hosting;

namespace AppDomainExtension.ObjectLoader
{
    using System;
    using Carriers.Parameter;
    using Fdt.ClrExtension;
    using Fdt.Deployment;
    using Fdt.Dtm;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.Ui;
    using Fdt.InteractionManagement;
    using Fdt.InteractionManagement.Configuration;
    using System.Collections.Generic;
    using System.Linq;
    using System.Reflection;
    using System.Windows.Interop;
    using Utility;

    internal sealed class AppDomainObjectLoader : MarshalByRefObject, IAppDomainObjectLoader
    {
        /// <summary>
        /// Hooks assembly resolution for the AppDomain this loader is constructed in, so requests
        /// for an assembly already loaded there are answered from that domain's loaded list.
        /// </summary>
        public AppDomainObjectLoader()
        {
            AppDomain.CurrentDomain.AssemblyResolve += CurrentDomainOnAssemblyResolve;
        }

        /// <summary>
        /// Keyed by the marshaller passed to CreateClientWindow so Close can find and dispose the
        /// matching host (a WpfHost); adding the same function twice throws. Held as IDisposable so
        /// the loader also loads where WPF is missing (Mono).
        /// </summary>
        private readonly Dictionary<IDtmUiFunctionRemoteable, IDisposable> _hosts = new Dictionary<IDtmUiFunctionRemoteable, IDisposable>();

        public override object InitializeLifetimeService()
        {
            // Return null to indicate that this instance of the class will live indefinitely, 
            // or until it is explicitly released within and across application domains by the AppDomain.Unload() method.
            return null;
        }

        #region IAppDomainObjectLoader Members

        /// <summary>
        /// Dispose Appdomain Object Loader Remoting Object Instance
        /// </summary>
        public void Dispose()
        {
            // The interaction manager is null if Initialize never ran; the as-cast then yields
            // null and only the third-party cleanup runs.
            var disposable = _interactionManager as IDisposable;

            if (disposable != null)
            {
                disposable.Dispose();
            }

            CleanupThirdPartyComponents();
        }

        /// <summary>
        /// Initialize interaction in the appdomain
        /// </summary>
        /// <param name="configuration">configuration for the interactionmanager</param>
        public void Initialize(ParameterCarrier<InteractionManagerConfiguration> configuration = null)
        {
            // create interactionmanager
            if (configuration == null)
            {
                _interactionManager = new InteractionManager();
            }
            else
            {
                _interactionManager = new InteractionManager(configuration.Get());
            }

            // Every Create…Marshaller method relies on _interactionManager being set and
            // initialized here.
            _interactionManager.Initialize(true);

            // Where WPF is missing (Mono) there is no Application to create and no window to host.
            if (Type.GetType("System.Windows.Application, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35") != null)
            {
                // Type.GetType returns null rather than throwing when PresentationFramework cannot
                // be loaded, so the WPF branch is simply skipped.
                CreateApplication();
            }
        }

        private static void CreateApplication()
        {
            // Constructing an Application sets Application.Current for this domain, which
            // WpfHost.Dispose uses to reach the dispatcher; OnExplicitShutdown keeps the
            // application running when hosted windows close.
            var application = new System.Windows.Application
            {
                ShutdownMode = System.Windows.ShutdownMode.OnExplicitShutdown
            };
        }

        public IDtmUiFunctionRemoteable CreateDtmUiFunctionMarshaller(
            ref string dtmRootPath,
            ParameterCarrier<DynamicClassReference> uiFunctionRefCarrier
            )
        {
            if (uiFunctionRefCarrier == null)
            {
                throw new ArgumentException("DynamicClassReference cannot be null", "uiFunctionRefCarrier");
            }

            var loadingInfo = new DtmObjectLoadingInfo { DtmRootPath = dtmRootPath, DtmObjectRef = uiFunctionRefCarrier.Get() };

            // The interaction manager resolves the root path of the UI assembly into the loading
            // info; it is passed back through the ref parameter so the caller sees the path used.
            IDtmUiFunction dtmUiFunction = _interactionManager.LoadDtmUiFunction(loadingInfo);
            dtmRootPath = loadingInfo.DtmRootPath;

            // modal and nonmodal
            if (dtmUiFunction is IDtmUiFunctionNonModal)
            {
                // modal is superior to nonmodal for WPF

                // modal support
                if (dtmUiFunction is IDtmUiFunctionModal)
                {
                    // modal and nonmodal
                    return new DtmUiFunctionDualModeMarshaller((IDtmUiFunctionNonModal)dtmUiFunction);
                }

                // only nonmodal
                return new DtmUiFunctionNonModalMarshaller((IDtmUiFunctionNonModal)dtmUiFunction);
            }

            // modal only support
            if (dtmUiFunction is IDtmUiFunctionModal)
            {
                // only modal
                return new DtmUiFunctionModalMarshaller((IDtmUiFunctionModal)dtmUiFunction);
            }

            // clientside support for embedded editor
            if (dtmUiFunction is IDtmUiControlFunction)
            {
                // A control function gets this marshaller only when it implements neither modal
                // nor nonmodal interface, since those checks come first.
                return new DtmUiControlFunctionMarshaller((IDtmUiControlFunction)dtmUiFunction);
            }

            // neither modal nor nonmodal
            var dtmUiFunctionMarshaller = new DtmUiFunctionMarshaller(dtmUiFunction);

            // Fallback for a function that implements none of the interfaces checked above.
            return dtmUiFunctionMarshaller;
        }

        public IDtmRemoteable CreateDtmMarshaller(ref string dtmRootPath, ParameterCarrier<DynamicClassReference> dtmRef)
        {
            if (dtmRef == null)
            {
                throw new ArgumentException("DynamicClassReference cannot be null", "dtmRef");
            }

            DynamicClassReference dynamicClassReference = dtmRef.Get();

            // The resolved path replaces the caller's value before loading, so the DTM is loaded
            // from the same root path that is reported back.
            dtmRootPath = _interactionManager.ResolveRootPath(dtmRootPath, dynamicClassReference.AssemblyInfo);
            IDtm dtm = _interactionManager.LoadDtm(dtmRootPath, dynamicClassReference);

            var marshaller = new DtmMarshaller(dtm);

            return marshaller;
        }

        public IDtmInfoBuilderRemoteable CreateDtmInfoBuilderMarshaller(ref string dtmRootPath, ParameterCarrier<DynamicClassReference> dtmInfoRef)
        {
            if (dtmInfoRef == null)
            {
                throw new ArgumentException("DynamicClassReference cannot be null", "dtmInfoRef");
            }

            DynamicClassReference dynamicClassReference = dtmInfoRef.Get();

            dtmRootPath = _interactionManager.ResolveRootPath(dtmRootPath, dynamicClassReference.AssemblyInfo);
            IDtmInfoBuilder dtmInfoBuilder = _interactionManager.LoadDtmInfoBuilder(dtmRootPath, dynamicClassReference);

            var marshaller = new DtmInfoBuilderMarshaller(dtmInfoBuilder);

            return marshaller;
        }

        public IStaticFunctionRemoteable CreateStaticFunctionMarshaller(ref string dtmRootPath, ParameterCarrier<DynamicClassReference> staticFunctionRef)
        {
            if (staticFunctionRef == null)
            {
                throw new ArgumentException("DynamicClassReference cannot be null", "staticFunctionRef");
            }

            DynamicClassReference dynamicClassReference = staticFunctionRef.Get();

            dtmRootPath = _interactionManager.ResolveRootPath(dtmRootPath, dynamicClassReference.AssemblyInfo);
            IStaticFunction staticFunction = _interactionManager.LoadStaticFunction(dtmRootPath, dynamicClassReference);

            var marshaller = new StaticFunctionMarshaller(staticFunction);

            return marshaller;
        }

        public nint CreateClientWindow(IDtmUiControlFunctionRemoteable dtmUiControlFunction)
        {
            if (dtmUiControlFunction == null)
            {
                throw new ArgumentException("Function cannot be null", "dtmUiControlFunction");
            }

            // The control object is passed unchanged to WpfHost.SetContent, which accepts a WPF
            // UIElement or a Windows Forms Control.
            object ui = dtmUiControlFunction.CreateControl();

            var parameters = new HwndSourceParameters("TODO")
            {
                WindowStyle = 0
            };

            // Creating the HwndSource creates its native window at once, so the handle is valid on
            // the next line.
            var hwndSource = new HwndSource(parameters);
            nint hwnd = hwndSource.Handle;

            // Making the window a clipping child lets it be embedded in another window;
            // SWP_FRAMECHANGED makes Windows apply the new style while NOSIZE, NOMOVE and NOZORDER
            // leave size, position and z-order unchanged.
            NativeMethods.SetWindowLong(hwnd, GWL_STYLE, WS_CHILD | WS_CLIPCHILDREN);
            NativeMethods.SetWindowPos(hwnd, IntPtr.Zero, 0, 0, 0, 0, SWP_FRAMECHANGED | SWP_NOSIZE | SWP_NOMOVE | SWP_NOZORDER);
            // Manual sizing leaves the window size to whoever sizes the native window instead of
            // to the WPF content.
            hwndSource.SizeToContent = System.Windows.SizeToContent.Manual;

            var wpfHost = new WpfHost(hwndSource);
            wpfHost.SetContent(ui);

            _hosts.Add(dtmUiControlFunction, wpfHost);

            // When the input site raises TabbingFinished, the host sends its focus message to the
            // remote parent window it was told about.
            var inputSite = new InputSite(hwndSource);
            ((IKeyboardInputSink)hwndSource).KeyboardInputSite = inputSite;

            inputSite.TabbingFinished += wpfHost.MoveFocusToRemoteParentWindow;

            hwndSource.RootVisual = wpfHost;
            // From here on the host answers the size, focus and parent-handle messages sent to
            // this window.
            hwndSource.AddHook(wpfHost.WndHook);

            // The raw handle is all the caller receives; the window is released by passing the
            // same function to Close.
            return hwnd;
        }

        public void Close(IDtmUiFunctionRemoteable marshaller)
        {
            // The indexer throws KeyNotFoundException for a function never passed to
            // CreateClientWindow or already closed; removal follows disposal, so an exception from
            // Dispose leaves the entry in place.
            IDisposable wpfHost = _hosts[marshaller];

            wpfHost.Dispose();

            _hosts.Remove(marshaller);
        }

        #endregion

        #region Private members

        private Fdt.InteractionManagement.IInteractionManager _interactionManager;

        private static void CleanupThirdPartyComponents()
        {
            try
            {
                CleanupSystemParameter2();
            }
            catch (Exception)
            {
                // exceptions in clean up are not relevant since the application shutdowns
            }
        }

        /// <summary>
        /// Uses reflection on the Microsoft.Windows.Shell library, if it is loaded, to dispose the
        /// message window wrapper held by the static SystemParameters2 singleton; each missing
        /// piece (assembly, field or singleton) ends the method quietly.
        /// </summary>
        private static void CleanupSystemParameter2()
        {
            try
            {
                // find Microsoft.Windows.Shell
                Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
                // The trailing comma makes this match the exact simple name, not longer names that
                // merely begin with it.
                Assembly assembly = assemblies.FirstOrDefault(a => a.FullName.StartsWith("Microsoft.Windows.Shell,"));

                if (assembly == null)
                {
                    return;
                }

                // find Microsoft.Windows.Shell.SystemParameters2
                Type systemParameters2Type = assembly.GetType("Microsoft.Windows.Shell.SystemParameters2", false);

                // find static '_threadLocalSingleton' member
                FieldInfo threadLocalSingletonInfo = systemParameters2Type.GetField(
                                                                                    "_threadLocalSingleton",
                                                                                    BindingFlags.Static |
                                                                                    BindingFlags.NonPublic);

                if (threadLocalSingletonInfo == null)
                {
                    return;
                }

                // find '_messageHwnd' dependency HwndWrapper
                FieldInfo messageHwndInfo = systemParameters2Type.GetField(
                                                                           "_messageHwnd",
                                                                              BindingFlags.Instance | BindingFlags.NonPublic);

                if (messageHwndInfo == null)
                {
                    return;
                }

                // get '_threadLocalSingleton'
                object threadLocalSingleton = threadLocalSingletonInfo.GetValue(null);

                // A null singleton means no instance was created, so there is no window to
                // dispose.
                if (threadLocalSingleton == null)
                {
                    return;
                }

                // get '_messageHwnd'
                object hwndWrapper = messageHwndInfo.GetValue(threadLocalSingleton);

                // dispose '_messageHwnd'
                var disposable = hwndWrapper as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            catch (Exception)
            {
                // exceptions in clean up are not relevant since the application shutdowns
            }
        }

        /// <summary>
        /// Assembly resolution for third party DLLs (e.g. same name but different version inside the same process)
        /// </summary>
        private Assembly CurrentDomainOnAssemblyResolve(object sender, ResolveEventArgs args)
        {
            // Only assemblies already loaded into this domain are searched, and the full display
            // name must match exactly, version and public key token included; returning null lets
            // resolution fail as usual.
            Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();

            Assembly assemblyFound = assemblies.FirstOrDefault(a => a.GetName().FullName == args.Name);

            return assemblyFound;
        }

        #region Private constants

        /// <summary>
        /// Win32 window style value and SetWindowPos flags used by CreateClientWindow.
        /// </summary>
        public const int GWL_STYLE = -16;

        public const int VK_SHIFT = 0x10;
        public const int VK_CONTROL = 0x11;
        public const int VK_MENU = 0x12;

        public const uint WS_CHILD = 0x40000000;
        public const uint WS_CLIPCHILDREN = 0x02000000;

        public const uint SWP_FRAMECHANGED = 0x0020;

        public const uint SWP_NOSIZE = 0x0001;
        public const uint SWP_NOMOVE = 0x0002;
        public const uint SWP_NOZORDER = 0x0004;
        public const uint SWP_NOACTIVATE = 0x0010;
        public const uint SWP_ASYNCWINDOWPOS = 0x4000;

        /// <summary>
        /// Standard Win32 keyboard and IME message ids.
        /// </summary>
        public const uint WM_KEYFIRST = 0x0100;
        public const uint WM_KEYDOWN = 0x0100;
        public const uint WM_KEYUP = 0x0101;
        public const uint WM_CHAR = 0x0102;
        public const uint WM_DEADCHAR = 0x0103;
        public const uint WM_SYSKEYDOWN = 0x0104;
        public const uint WM_SYSKEYUP = 0x0105;
        public const uint WM_SYSCHAR = 0x0106;
        public const uint WM_SYSDEADCHAR = 0x0107;
        public const uint WM_KEYLAST = 0x0108;
        public const uint WM_IME_STARTCOMPOSITION = 0x010D;
        public const uint WM_IME_ENDCOMPOSITION = 0x010E;
        public const uint WM_IME_COMPOSITION = 0x010F;
        public const uint WM_IME_KEYLAST = 0x010F;

        #endregion

        #endregion
    }
}
