/*
 * Hosts DTM objects in a separate process and exposes them to a remote caller. It loads DTMs, info
 * builders, static functions and UI functions through an interaction manager, registers each
 * object in a managed object table, and returns the ObjectReference the caller uses for later
 * calls through InvokeMethod. Setup supplies the table and the return channel, and Initialize
 * creates the UI host, extension manager and interaction manager; both must run before any load or
 * window call. Every window call branches on the configured app-domain creation mode. When the
 * mode is not Off, the work goes to AppDomainExtensionManager; otherwise windows are tracked in
 * _hostWindows, and UI objects are created on the GUI thread through
 * App.SynchronizationContext.Send.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Interop;
using System.Xml;
using AppDomainExtension;
using AppDomainExtension.Configuration;
using Fdt.ClrExtension.Common.HostProcess;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Exceptions;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using InputSite = AppDomainExtension.Hosting.InputSite;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;

namespace Fdt.ClrExtension.Common.Surrogate
{
    internal class SurrogateManager : ISurrogateManager, IGenericInvocation, IDisposable
    {
        #region Constants

        /// <summary>
        /// Index passed to SetWindowLong in CreateClientWindow so that the call replaces the window
        /// style.
        /// </summary>
        public const int GWL_STYLE = -16;

        public const int VK_SHIFT = 0x10;
        public const int VK_CONTROL = 0x11;
        public const int VK_MENU = 0x12;

        /// <summary>
        /// Style bits written over the HwndSource's own style in CreateClientWindow, so the window
        /// becomes a child that does not paint over its child windows.
        /// </summary>
        public const uint WS_CHILD = 0x40000000;
        public const uint WS_CLIPCHILDREN = 0x2000000;

        /// <summary>
        /// SetWindowPos flags. CreateClientWindow combines NOZORDER, NOMOVE, NOSIZE and
        /// FRAMECHANGED, so the only effect of that call is applying the changed style.
        /// </summary>
        public const uint SWP_FRAMECHANGED = 0x0020;
        public const uint SWP_NOSIZE = 0x0001;
        public const uint SWP_NOMOVE = 0x0002;
        public const uint SWP_NOZORDER = 0x0004;
        public const uint SWP_NOACTIVATE = 0x0010;
        public const uint SWP_ASYNCWINDOWPOS = 0x4000;

        /// <summary>
        /// Windows keyboard and IME message identifiers.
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

        #region Fields

        /// <summary>
        /// Thread handed in by the constructor. ChangeCulture updates its UI culture together with
        /// the server thread's.
        /// </summary>
        private readonly Thread _mainGuiThread;
        /// <summary>
        /// Thread that ran the constructor, so the instance must be built on the thread that serves
        /// remote calls.
        /// </summary>
        private readonly Thread _serverThread;

        /// <summary>
        /// Created in Initialize. Dispose disposes it only if the concrete instance implements
        /// IDisposable.
        /// </summary>
        private IInteractionManager _interactionManager;
        /// <summary>
        /// Registry that turns local objects into ObjectReferences and resolves references back
        /// into objects. It is set by Setup and is needed by every load and invocation method.
        /// </summary>
        private IManagedObjectTable _managedObjectTable;

        private IUiHost _uiHost;

        /// <summary>
        /// Windows created in this process. It is only filled and searched when the app-domain
        /// creation mode is Off.
        /// </summary>
        private List<HostWindowInfo> _hostWindows;

        /// <summary>
        /// Channel back to the caller. Window close requests are sent through it as InvokeCallback
        /// calls on the caller's handler object.
        /// </summary>
        private IGenericInvocation _remoteInvocation;
        private AppDomainExtensionManager _appDomainLoader;
        /// <summary>
        /// Its AppDomainCreationMode selects, in every window and UI method, between delegating to
        /// _appDomainLoader and the in-process path.
        /// </summary>
        private AppDomainExtensionConfiguration _appDomainConfiguration;

        #endregion
        #region Constructors

        /// <summary>
        /// Captures both threads whose UI culture ChangeCulture later changes. The current thread
        /// is recorded as the server thread.
        /// </summary>
        public SurrogateManager(Thread mainGuiThread)
        {
            _mainGuiThread = mainGuiThread;
            _serverThread = Thread.CurrentThread;
        }

        #endregion
        #region IGenericInvocation Members

        /// <summary>
        /// Must be called before any Load or window method, because those dereference
        /// _managedObjectTable and close requests use _remoteInvocation.
        /// </summary>
        public void Setup(IGenericInvocation remoteInvocation, IManagedObjectTable managedObjectTable)
        {
            _managedObjectTable = managedObjectTable;
            _remoteInvocation = remoteInvocation;
        }

        #endregion
        #region Public Methods

        /// <summary>
        /// The extension manager field is set to null after disposal so that a repeated Dispose
        /// skips it.
        /// </summary>
        public void Dispose()
        {
            if (_interactionManager != null)
            {
                var disposable = (_interactionManager as IDisposable);
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            if (_appDomainLoader != null)
            {
                _appDomainLoader.Dispose();
                _appDomainLoader = null;
            }
        }

        /// <summary>
        /// Builds the collaborators used by every other method. A null or empty app-domain
        /// configuration yields mode Off, which sends all window calls down the in-process path. A
        /// null or empty interaction-manager string yields a default-constructed
        /// InteractionManager. Malformed XML in either string throws from DataContractSerializer,
        /// and any fields already assigned by then stay set.
        /// </summary>
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope", Justification = "The object will be disposed later.")]
        public void Initialize(string serializedInteractionManagerConfiguration, string appDomainExtensionConfiguration)
        {
            _uiHost = new UiHost();

            if (string.IsNullOrEmpty(appDomainExtensionConfiguration))
            {
                _appDomainConfiguration = new AppDomainExtensionConfiguration { AppDomainCreationMode = AppDomainCreationMode.Off };
            }
            else
            {
                _appDomainConfiguration = DeserialzieAppDomainConfiguration(appDomainExtensionConfiguration);
            }
            // The extension manager receives the configuration loaded by
            // InteractionManager.LoadConfiguration, not the serialized configuration parsed below.
            var imConfiguration = InteractionManagement.InteractionManager.LoadConfiguration();
            _appDomainLoader = new AppDomainExtensionManager(_uiHost, _appDomainConfiguration, imConfiguration);

            // Created here rather than in the constructor, so window calls made before Initialize
            // find no list.
            _hostWindows = new List<HostWindowInfo>();

            InteractionManagerConfiguration configuration = null;
            if (!string.IsNullOrEmpty(serializedInteractionManagerConfiguration))
            {
                using (var reader = new StringReader(serializedInteractionManagerConfiguration))
                using (var xmlReader = XmlReader.Create(reader))
                {
                    var serializer = new DataContractSerializer(typeof(InteractionManagerConfiguration));
                    configuration = (InteractionManagerConfiguration)serializer.ReadObject(xmlReader);
                }
            }

            if (configuration != null)
            {
                _interactionManager = new InteractionManagement.InteractionManager(configuration);
            }
            else
            {
                _interactionManager = new InteractionManagement.InteractionManager();
            }
            // Initialize is called with true on the new interaction manager before any DTM load
            // can use it.
            _interactionManager.Initialize(true);
        }

        /// <summary>
        /// Resolves the root path and writes it back through the ref parameter, so the caller
        /// learns the resolved path. An exception during resolving or loading, or a null result,
        /// becomes a ClrExtensionException whose message lists the assembly path, assembly name and
        /// class name. A successful load is registered in the object table, and its reference is
        /// returned.
        /// </summary>
        public ObjectReference LoadDtm(ref string dtmRootPath, DynamicClassReference dtmRef)
        {
            IDtm dtm;
            try
            {
                dtmRootPath = _interactionManager.ResolveRootPath(dtmRootPath, dtmRef.AssemblyInfo);
                dtm = _interactionManager.LoadDtm(dtmRootPath, dtmRef);
            }
            catch (Exception exception)
            {
                string fatalMessage = FormatLoadErrorMessage(dtmRef);
                throw new ClrExtensionException(fatalMessage, exception);
            }
            if (dtm == null)
            {
                string fatalMessage = FormatLoadErrorMessage(dtmRef);
                throw new ClrExtensionException(fatalMessage);
            }

            ObjectReference reference = _managedObjectTable.AddLocalObject(dtm);
            return reference;
        }

        /// <summary>
        /// Path resolution runs on the calling thread and outside any try block, so its exceptions
        /// reach the caller unwrapped. The load itself runs through DoLoadDtmUi on the GUI
        /// synchronization context, and that method's result is returned.
        /// </summary>
        public ObjectReference LoadDtmUi(ref string dtmRootPath, AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo)
        {
            dtmRootPath = _interactionManager.ResolveDtmUiFunctionRootPath(dtmRootPath, assemblyInfo);
            return App.SynchronizationContext.Send(DoLoadDtmUi, dtmRootPath, assemblyInfo, uiFunctionInfo);
        }

        /// <summary>
        /// Same pattern as LoadDtm, applied to an info builder: resolve the path, load it, turn
        /// failures or a null result into ClrExtensionException, then register it.
        /// </summary>
        public ObjectReference LoadDtmInfoBuilder(ref string dtmRootPath, DynamicClassReference dtmInfoRef)
        {
            IDtmInfoBuilder dtmInfoBuilder;
            try
            {
                dtmRootPath = _interactionManager.ResolveRootPath(dtmRootPath, dtmInfoRef.AssemblyInfo);
                dtmInfoBuilder = _interactionManager.LoadDtmInfoBuilder(dtmRootPath, dtmInfoRef);
            }
            catch (Exception exception)
            {
                string fatalMessage = FormatLoadErrorMessage(dtmInfoRef);
                throw new ClrExtensionException(fatalMessage, exception);
            }
            if (dtmInfoBuilder == null)
            {
                string fatalMessage = FormatLoadErrorMessage(dtmInfoRef);
                throw new ClrExtensionException(fatalMessage);
            }

            ObjectReference reference = _managedObjectTable.AddLocalObject(dtmInfoBuilder);
            return reference;
        }

        /// <summary>
        /// Same pattern as LoadDtm, applied to a static function.
        /// </summary>
        public ObjectReference LoadStaticFunction(ref string dtmRootPath, DynamicClassReference staticFunctionRef)
        {
            IStaticFunction staticFunction;
            try
            {
                dtmRootPath = _interactionManager.ResolveRootPath(dtmRootPath, staticFunctionRef.AssemblyInfo);
                staticFunction = _interactionManager.LoadStaticFunction(dtmRootPath, staticFunctionRef);
            }
            catch (Exception exception)
            {
                string fatalMessage = FormatLoadErrorMessage(staticFunctionRef);
                throw new ClrExtensionException(fatalMessage, exception);
            }
            if (staticFunction == null)
            {
                string fatalMessage = FormatLoadErrorMessage(staticFunctionRef);
                throw new ClrExtensionException(fatalMessage);
            }

            ObjectReference reference = _managedObjectTable.AddLocalObject(staticFunction);
            return reference;
        }

        /// <summary>
        /// Resolves the UI function under the interface type named in the reference. For example, a
        /// reference whose ImplementedInterface names IDtmUiFunctionNonModal is looked up with
        /// GetObject&lt;IDtmUiFunctionNonModal&gt;, and any other name falls back to
        /// IDtmUiFunction. The optional status object is taken from the caller's side as a remote
        /// object. In-process, the new window gets a fresh Guid reference and is added to
        /// _hostWindows.
        /// </summary>
        public HostWindowReference CreateHostWindow(HostWindowConfiguration hostWindowConfiguration, ObjectReference closeRequestHandler, ObjectReference dtmUiFunctionRef, ObjectReference dtmUiStatus)
        {
            IDtmUiFunction dtmUiFunction;
            var implementedInterface = TypeParser.GetType(dtmUiFunctionRef.ImplementedInterface);
            if (implementedInterface == typeof (IDtmUiFunctionModal))
            {
                dtmUiFunction = _managedObjectTable.GetObject<IDtmUiFunctionModal>(dtmUiFunctionRef);
            }
            else if (implementedInterface == typeof (IDtmUiFunctionNonModal))
            {
                dtmUiFunction = _managedObjectTable.GetObject<IDtmUiFunctionNonModal>(dtmUiFunctionRef);
            }
            else
            {
                dtmUiFunction = _managedObjectTable.GetObject<IDtmUiFunction>(dtmUiFunctionRef);
            }
            if (dtmUiFunction == null)
            {
                throw new ArgumentException(Resources.CouldNotFoundSpecifiedDtmUiFunction, "dtmUiFunctionRef");
            }

            // Stays null when the caller passes no status reference, and is handed on as null to
            // window creation.
            IUiStatusFacade uiStatus = null;
            if (dtmUiStatus != null)
            {
                uiStatus = (IUiStatusFacade)_managedObjectTable.GetOrAddRemoteObject(dtmUiStatus);
            }

            // When application domains are enabled, the window is built by the extension manager
            // and is never added to _hostWindows, so the lookups below find only windows made in
            // this process; its close request goes to the caller's handler directly.
            if (_appDomainConfiguration.AppDomainCreationMode != AppDomainCreationMode.Off)
            {
                return _appDomainLoader.CreateHostWindow(hostWindowConfiguration,
                    windowReference => _remoteInvocation.InvokeMethod(closeRequestHandler, new MethodReference(MethodType.InvokeCallback), new[] { ParameterCarrier.Create(windowReference) }),
                    dtmUiFunction, uiStatus);
            }
            else
            {
                // Only non-modal functions provide actions. A NotImplementedException from either
                // getter is swallowed; if it comes from CustomActions, StandardActions keeps the
                // value already read.
                IStandardActions standardActions = null;
                IApplicationSpecificActions customActions = null;
                var dtmNonModal = (dtmUiFunction as IDtmUiFunctionNonModal);
                if (dtmNonModal != null)
                {
                    try
                    {
                        standardActions = dtmNonModal.StandardActions;
                        customActions = dtmNonModal.CustomActions;
                    }
                    catch (NotImplementedException)
                    { }
                }

                var uiHost = _uiHost.CreateWindow(hostWindowConfiguration, uiStatus, standardActions, customActions);

                var reference = new HostWindowReference(Guid.NewGuid());
                // HostWindowInfo subscribes to the window's events through its Window setter, and
                // its close request calls HandleUiCloseRequest with this reference.
                var window = new HostWindowInfo(HandleUiCloseRequest) { Window = uiHost, CloseRequestHandler = closeRequestHandler, WindowReference = reference, DtmUiFunction = dtmUiFunction };
                _hostWindows.Add(window);
                return window.WindowReference;
            }
        }

        /// <summary>
        /// Returns the Win32 handle of the window after its control has been placed in it.
        /// IntPtr.Zero is returned when the reference is unknown, when the stored function is not a
        /// control function, or when the created control is neither a WinForms Control nor a WPF
        /// UIElement.
        /// </summary>
        public IntPtr ShowHostWindow(HostWindowReference hostWindowReference)
        {
            if (_appDomainConfiguration.AppDomainCreationMode != AppDomainCreationMode.Off)
            {
                return _appDomainLoader.ShowHostWindowEx(hostWindowReference);
            }

            var window = _hostWindows.FirstOrDefault(it => it.WindowReference.Reference == hostWindowReference.Reference);
            if (window == null)
            {
                return IntPtr.Zero;
            }

            var dtmUiControlFunction = (window.DtmUiFunction as IDtmUiControlFunction);
            if (dtmUiControlFunction == null)
            {
                return IntPtr.Zero;
            }

            // Only CreateControl runs through the GUI synchronization context. The hosting calls
            // below run on the calling thread.
            var winFormsControlObject = App.SynchronizationContext.Send(() => dtmUiControlFunction.CreateControl());
            var winFormsControl = winFormsControlObject as Control;
            // WinForms is tested before WPF, so an object that is a Control is always hosted as
            // WinForms.
            if (winFormsControl != null)
            {
                window.Window.HostWinFormsControl(winFormsControl);
                return window.Window.Win32Handle;
            }
            var wpfControl = winFormsControlObject as UIElement;
            if (wpfControl != null)
            {
                window.Window.HostWpfControl(wpfControl);
                return window.Window.Win32Handle;
            }

            return IntPtr.Zero;
        }

        /// <summary>
        /// Uses the same interface lookup as CreateHostWindow, except that the fallback type is
        /// IDtmUiControlFunction. The entire window creation then runs through the GUI
        /// synchronization context, including the app-domain branch of the private overload.
        /// </summary>
        public IntPtr CreateClientWindow(ObjectReference dtmUiFunctionRef)
        {
            IDtmUiControlFunction dtmUiControlFunction;
            var implementedInterface = TypeParser.GetType(dtmUiFunctionRef.ImplementedInterface);
            if (implementedInterface == typeof (IDtmUiFunctionModal))
            {
                dtmUiControlFunction = _managedObjectTable.GetObject<IDtmUiFunctionModal>(dtmUiFunctionRef);
            }
            else if (implementedInterface == typeof (IDtmUiFunctionNonModal))
            {
                dtmUiControlFunction = _managedObjectTable.GetObject<IDtmUiFunctionNonModal>(dtmUiFunctionRef);
            }
            else
            {
                dtmUiControlFunction = _managedObjectTable.GetObject<IDtmUiControlFunction>(dtmUiFunctionRef);
            }
            if (dtmUiControlFunction == null)
            {
                throw new ArgumentException(Resources.CouldNotFoundSpecifiedDtmUiFunction, "dtmUiFunctionRef");
            }

            var hwnd = App.SynchronizationContext.Send(() => CreateClientWindow(dtmUiControlFunction));
            return hwnd;
        }

        /// <summary>
        /// Builds a bare HwndSource, restyles it as a child window, places the control in a WpfHost
        /// as its root visual, and returns the handle. The window is not added to _hostWindows, so
        /// CloseDtmUserInterface cannot find it.
        /// </summary>
        private IntPtr CreateClientWindow(IDtmUiControlFunction dtmUiControlFunction)
        {
            if (_appDomainConfiguration.AppDomainCreationMode != AppDomainCreationMode.Off)
            {
                return _appDomainLoader.CreateClientWindow(dtmUiControlFunction);
            }
            var uiControl = dtmUiControlFunction.CreateControl();
            HwndSource source = new HwndSource(new HwndSourceParameters("TODO") { WindowStyle = 0 });

            var hwnd = source.Handle;
            // SetWindowLong replaces the whole style with child and clip-children bits. The
            // SetWindowPos call that follows, with FRAMECHANGED, makes the new style take effect
            // while keeping position, size and Z order.
            NativeMethods.SetWindowLong(hwnd, GWL_STYLE, WS_CHILD | WS_CLIPCHILDREN);
            NativeMethods.SetWindowPos(hwnd, IntPtr.Zero, 0, 0, 0, 0, SWP_NOZORDER | SWP_NOMOVE | SWP_NOSIZE | SWP_FRAMECHANGED);
            // Manual sizing leaves the window size to the parent instead of fitting it to the
            // content.
            source.SizeToContent = SizeToContent.Manual;

            var host = new WpfHost(source);
            host.SetContent(uiControl);
            // The input site handles keyboard navigation. When tabbing leaves the hosted content,
            // focus moves to the remote parent window.
            var adapter = new InputSite(source);
            ((IKeyboardInputSink)source).KeyboardInputSite = adapter;
            adapter.TabbingFinished += host.MoveFocusToRemoteParentWindow;
            source.RootVisual = host;
            // The host's WndHook is added to the source's message handling.
            source.AddHook(host.WndHook);

            return hwnd;
        }

        /// <summary>
        /// The window is force-closed first, then removed from the list, and only then are its
        /// event handlers detached, so any event raised while closing still finds a live entry.
        /// A window built by the extension manager is closed there; an unknown reference is refused.
        /// </summary>
        public void CloseDtmUserInterface(HostWindowReference hostWindowReference)
        {
            if (_appDomainConfiguration.AppDomainCreationMode != AppDomainCreationMode.Off)
            {
                _appDomainLoader.CloseDtmUserInterface(hostWindowReference);
                return;
            }

            var hostWindow = _hostWindows.FirstOrDefault(it => it.WindowReference.Reference == hostWindowReference.Reference);
            if (hostWindow == null)
            {
                throw new ArgumentException("The window reference is unknown.", "hostWindowReference");
            }
            hostWindow.Window.ForceClose();
            _hostWindows.Remove(hostWindow);
            hostWindow.Cleanup();
        }

        /// <summary>
        /// Only CurrentUICulture of the two captured threads changes. Their CurrentCulture and all
        /// other threads stay as they were.
        /// </summary>
        public void ChangeCulture(CultureInfo culture)
        {
            _mainGuiThread.CurrentUICulture = culture;
            _serverThread.CurrentUICulture = culture;
        }

        /// <summary>
        /// Entry point for remote calls on loaded objects. The target reference is resolved and
        /// invoked by the object table's local invocation.
        /// </summary>
        public InvokeResult InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
        {
            var result = _managedObjectTable.LocalInvocation.InvokeMethod(target, method, parameterCarriers);
            return result;
        }

        /// <summary>
        /// Forwards disposal of a registered object to the object table's local invocation.
        /// </summary>
        public void InvokeDispose(ObjectReference target)
        {
            _managedObjectTable.LocalInvocation.InvokeDispose(target);
        }

        #endregion
        #region Private Methods

        /// <summary>
        /// Builds the four-line message used for UI-function load failures, writing "(null)" for
        /// any missing part. For example, assembly info with a null Path and Name "A", plus an
        /// unrecognised info type, yields "Assembly Path: (null)", "Assembly Name: A" and "Class
        /// Name: (null)".
        /// </summary>
        private static string FormatLoadErrorMessage(AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo)
        {
            var builder = new StringBuilder();
            builder.AppendLine("Failed to load a DTM object in the surrogate process.");
            builder.Append("Assembly Path: ");
            if (assemblyInfo != null && assemblyInfo.Path != null)
            {
                builder.AppendLine(assemblyInfo.Path.ToString());
            }
            else
            {
                builder.AppendLine("(null)");
            }
            builder.Append("Assembly Name: ");
            if (assemblyInfo != null && assemblyInfo.Name != null)
            {
                builder.AppendLine(assemblyInfo.Name);
            }
            else
            {
                builder.AppendLine("(null)");
            }
            var className = GetClassName(uiFunctionInfo);
            builder.Append("Class Name: ");
            builder.AppendLine(className ?? "(null)");
            return builder.ToString();
        }

        /// <summary>
        /// Builds the same message from a class reference. A null AssemblyInfo prints "(null)" for
        /// both the path and the name.
        /// </summary>
        private static string FormatLoadErrorMessage(DynamicClassReference classReference)
        {
            var builder = new StringBuilder();
            builder.AppendLine("Failed to load a DTM object in the surrogate process.");
            builder.Append("Assembly Path: ");
            if (classReference.AssemblyInfo != null && classReference.AssemblyInfo.Path != null)
            {
                builder.AppendLine(classReference.AssemblyInfo.Path.ToString());
            }
            else
            {
                builder.AppendLine("(null)");
            }
            builder.Append("Assembly Name: ");
            if (classReference.AssemblyInfo != null && classReference.AssemblyInfo.Name != null)
            {
                builder.AppendLine(classReference.AssemblyInfo.Name);
            }
            else
            {
                builder.AppendLine("(null)");
            }
            builder.Append("Class Name: ");
            builder.AppendLine(classReference.ClassName ?? "(null)");
            return builder.ToString();
        }

        /// <summary>
        /// Returns the class name only for the three listed info subtypes; any other subtype, and
        /// null, return null.
        /// </summary>
        private static string GetClassName(UiFunctionInfo uiFunctionInfo)
        {
            if (uiFunctionInfo is UiControlFunctionInfo)
            {
                return uiFunctionInfo.ClassName;
            }
            if (uiFunctionInfo is UiAppFunctionInfo)
            {
                return uiFunctionInfo.ClassName;
            }
            if (uiFunctionInfo is UiCommandFunctionInfo)
            {
                return uiFunctionInfo.ClassName;
            }
            return null;
        }

        /// <summary>
        /// Runs on the GUI synchronization context for LoadDtmUi. In app-domain mode, a proxy is
        /// built from the root path and a DynamicClassReference carrying the UI function's class
        /// name; otherwise the interaction manager loads the function directly. The object is then
        /// registered under the first matching interface, in the order dual mode, non-modal, modal,
        /// command, then plain IDtmUiFunction. An object implementing several of these is therefore
        /// registered under the earliest one.
        /// </summary>
        private ObjectReference DoLoadDtmUi(string dtmRootPath, AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo)
        {
            IDtmUiFunction dtmUiFunction;
            try
            {
                if (_appDomainConfiguration.AppDomainCreationMode != AppDomainCreationMode.Off)
                {
                    var dtmUiLoadingInfo = new DtmObjectLoadingInfo { DtmRootPath = dtmRootPath, DtmObjectRef = new DynamicClassReference(assemblyInfo, uiFunctionInfo.ClassName) };
                    dtmUiFunction = _appDomainLoader.CreateDtmUiFunctionProxy(dtmUiLoadingInfo);
                }
                else
                {
                    dtmUiFunction = _interactionManager.LoadDtmUiFunction(dtmRootPath, assemblyInfo, uiFunctionInfo);
                }
            }
            catch (Exception exception)
            {
                string fatalMessage = FormatLoadErrorMessage(assemblyInfo, uiFunctionInfo);
                throw new ClrExtensionException(fatalMessage, exception);
            }
            if (dtmUiFunction == null)
            {
                string fatalMessage = FormatLoadErrorMessage(assemblyInfo, uiFunctionInfo);
                throw new ClrExtensionException(fatalMessage);
            }

            var dualModeUi = dtmUiFunction as IDtmUiFunctionDualMode;
            if (dualModeUi != null)
            {
                return _managedObjectTable.AddLocalObject(dualModeUi);
            }
            var dtmUiFunctionNonModal = (dtmUiFunction as IDtmUiFunctionNonModal);
            if (dtmUiFunctionNonModal != null)
            {
                return _managedObjectTable.AddLocalObject(dtmUiFunctionNonModal);
            }
            var dtmUiFunctionModal = (dtmUiFunction as IDtmUiFunctionModal);
            if (dtmUiFunctionModal != null)
            {
                return _managedObjectTable.AddLocalObject(dtmUiFunctionModal);
            }
            // A command function is wrapped, so the registered object exposes the UI members and
            // the execute members through IDtmUiCommandFunction.
            var commandFunction = (dtmUiFunction as ICommandFunction);
            if (commandFunction != null)
            {
                var commandFunctionWrapper = new DtmUiCommandFunctionWrapper(dtmUiFunction);
                return _managedObjectTable.AddLocalObject(commandFunctionWrapper);
            }
            return _managedObjectTable.AddLocalObject(dtmUiFunction);
        }

        /// <summary>
        /// Reads one AppDomainExtensionConfiguration from the XML string with
        /// DataContractSerializer. Invalid XML or a mismatched root element throws to Initialize.
        /// </summary>
        private static AppDomainExtensionConfiguration DeserialzieAppDomainConfiguration(string configurationXml)
        {
            using (var reader = new StringReader(configurationXml))
            using (var xmlReader = XmlReader.Create(reader))
            {
                var serializer = new DataContractSerializer(typeof(AppDomainExtensionConfiguration));
                var configuration = (AppDomainExtensionConfiguration)serializer.ReadObject(xmlReader);
                return configuration;
            }
        }

        /// <summary>
        /// Looks up the window by its Guid, then calls the caller's close handler as an
        /// InvokeCallback, passing the window's reference as the only parameter.
        /// </summary>
        private void HandleUiCloseRequest(HostWindowReference windowReference)
        {
            var hostWindow = _hostWindows.FirstOrDefault(it => it.WindowReference.Reference == windowReference.Reference);

            var methodRef = new MethodReference(MethodType.InvokeCallback);
            var parameterCarriers = new[] { ParameterCarrier.Create(hostWindow.WindowReference) };
            _remoteInvocation.InvokeMethod(hostWindow.CloseRequestHandler, methodRef, parameterCarriers);
        }
        #endregion

        #region Nested Types

        /// <summary>
        /// Ties one in-process window to its reference, the caller's close handler and the UI
        /// function shown in it. It also owns the subscriptions to the window's events.
        /// </summary>
        private class HostWindowInfo
        {
            #region Fields

            private readonly Action<HostWindowReference> _closeRequest;
            private IUiHostWindow _window;

            #endregion
            #region Constructors

            public HostWindowInfo(Action<HostWindowReference> closeRequest)
            {
                _closeRequest = closeRequest;
            }

            #endregion
            #region Public Properties

            public IUiHostWindow Window
            {
                get
                {
                    return _window;
                }
                // Detaches from the previous window before attaching to the new one, so replacing
                // the window does not leave handlers on the old one.
                set
                {
                    if (_window != null)
                    {
                        _window.UiControlLoaded -= HandleUiControlLoaded;
                        _window.UiCloseRequest -= HandleCloseRequest;
                    }
                    _window = value;
                    _window.UiControlLoaded += HandleUiControlLoaded;
                    _window.UiCloseRequest += HandleCloseRequest;
                }
            }
            public HostWindowReference WindowReference
            {
                get;
                set;
            }

            public ObjectReference CloseRequestHandler
            {
                get;
                set;
            }

            public IDtmUiFunction DtmUiFunction { get; set; }
            #endregion
            #region Private Methods

            /// <summary>
            /// Detaches both handlers and drops the window. After this call, no close or loaded
            /// event from that window reaches the manager.
            /// </summary>
            public void Cleanup()
            {
                if (_window != null)
                {
                    _window.UiControlLoaded -= HandleUiControlLoaded;
                    _window.UiCloseRequest -= HandleCloseRequest;
                }
                _window = null;
            }

            /// <summary>
            /// Passes this entry's WindowReference to the manager's close callback.
            /// </summary>
            private void HandleCloseRequest()
            {
                _closeRequest(WindowReference);
            }

            /// <summary>
            /// Forwards the loaded notification only when the UI function is a control function;
            /// other functions ignore it.
            /// </summary>
            private void HandleUiControlLoaded()
            {
                var dtmUiControlFunction = (DtmUiFunction as IDtmUiControlFunction);
                if (dtmUiControlFunction != null)
                {
                    dtmUiControlFunction.ControlLoaded();
                }
            }
            #endregion
        }

        /// <summary>
        /// Combines an object that implements both IDtmUiFunctionNonModal and IDtmUiFunctionModal
        /// into one IDtmUiFunctionDualMode. The constructor rejects null or an object missing
        /// either interface. Each shown member forwards to the non-modal side, and that side's
        /// three events are subscribed in the constructor and raised again as this wrapper's own
        /// events.
        /// </summary>
        private class DtmDualModeUiWrapper : IDtmUiFunctionDualMode
        {
            #region Fields

            private readonly IDtmUiFunctionNonModal _nonModal;
            private readonly IDtmUiFunctionModal _modal;

            #endregion
            #region Constructor

            public DtmDualModeUiWrapper(object dualModeUi)
            {
                if (dualModeUi == null)
                {
                    throw new ArgumentNullException("dualModeUi");
                }
                _nonModal = (dualModeUi as IDtmUiFunctionNonModal);
                if (_nonModal == null)
                {
                    throw new ArgumentException("The dual mode UI should implements the interface IDtmUiFunctionNonModal.", "dualModeUi");
                }
                _modal = (dualModeUi as IDtmUiFunctionModal);
                if (_modal == null)
                {
                    throw new ArgumentException("The dual mode UI should implements the interface IDtmUiFunctionModal.", "dualModeUi");
                }

                _nonModal.DataSourceChanged += HandleDataSourceChanged;
                _nonModal.ParametersSummaryStateChanged += HandleParametersSummaryStateChanged;
                _nonModal.ServiceModeActiveChanged += HandleServiceModeActiveChanged;
            }
            #endregion

            #region IDtmUiFunction Members

            public IAsyncResult BeginInit(
                string dtmRootPath,
                int functionId,
                string initData,
                TypeInfo dtmTypeInfo,
                IDtmUiMessaging dtmUiMessaging,
                UserInfo userInfo,
                IFrame frame,
                CloseMeRequestHandler closeMeRequestCallback,
                Guid invokeId,
                bool showIdentificationArea,
                ProgressCallback progress,
                AsyncCallback callback,
                object asyncState)
            {
                return _nonModal.BeginInit(dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);
            }

            public void EndInit(IAsyncResult asyncResult)
            {
                _nonModal.EndInit(asyncResult);
            }

            public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
            {
                return _nonModal.BeginClose(progress, callback, asyncState);
            }

            public FunctionResult EndClose(IAsyncResult asyncResult)
            {
                return _nonModal.EndClose(asyncResult);
            }

            public string DtmSystemGuiLabel
            {
                get { return _nonModal.DtmSystemGuiLabel; }
                set { _nonModal.DtmSystemGuiLabel = value; }
            }

            public TraceEventType TraceLevel
            {
                get { return _nonModal.TraceLevel; }
                set { _nonModal.TraceLevel = value; }
            }

            #endregion
            #region IUiControlFunction Members

            public object CreateControl()
            {
                return _nonModal.CreateControl();
            }

            public void ControlLoaded()
            {
                _nonModal.ControlLoaded();
            }

            #endregion
            #region IDtmUiFunctionNonModal Members

            public UiOperationMode OperationMode
            {
                get { return _nonModal.OperationMode; }
            }

            public ParametersSummaryState CurrentParameterSummaryState
            {
                get { return _nonModal.CurrentParameterSummaryState; }
            }

            public DataSource CurrentDataSource
            {
                get { return _nonModal.CurrentDataSource; }
            }

            public event DataSourceChangedHandler DataSourceChanged;
            public event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged;
            public event ServiceModeActiveChangedHandler ServiceModeActiveChanged;
            public IApplicationSpecificActions CustomActions
            {
                get { return _nonModal.CustomActions; }
            }

            public IStandardActions StandardActions
            {
                get { return _nonModal.StandardActions; }
            }

            #endregion
            #region Events Helpers

            /// <summary>
            /// The handler is copied into a local before the null check, so an unsubscribe between
            /// the check and the call cannot leave a null delegate to invoke.
            /// </summary>
            private void InvokeDataSourceChanged(DataSource newDataSource)
            {
                var handler = DataSourceChanged;
                if (handler != null)
                {
                    handler(newDataSource);
                }
            }

            private void InvokeParametersSummaryStateChanged(ParametersSummaryState newSummaryState)
            {
                var handler = ParametersSummaryStateChanged;
                if (handler != null)
                {
                    handler(newSummaryState);
                }
            }

            private void InvokeServiceModeActiveChanged(bool serviceModeIsActive, string descriptor)
            {
                var handler = ServiceModeActiveChanged;
                if (handler != null)
                {
                    handler(serviceModeIsActive, descriptor);
                }
            }

            #endregion
            #region Event Handling

            /// <summary>
            /// Re-raises the wrapped object's event, so subscribers of the wrapper receive it.
            /// </summary>
            private void HandleDataSourceChanged(DataSource newDataSource)
            {
                InvokeDataSourceChanged(newDataSource);
            }

            private void HandleParametersSummaryStateChanged(ParametersSummaryState newSummaryState)
            {
                InvokeParametersSummaryStateChanged(newSummaryState);
            }

            private void HandleServiceModeActiveChanged(bool serviceModeIsActive, string descriptor)
            {
                InvokeServiceModeActiveChanged(serviceModeIsActive, descriptor);
            }

            #endregion
        }

        /// <summary>
        /// Combines an object that implements both IDtmUiFunction and ICommandFunction. The
        /// constructor rejects null or an object missing either interface. Both fields refer to the
        /// same object: UI lifecycle members go through _uiFunction, and execute members go through
        /// _commandFunction.
        /// </summary>
        private class DtmUiCommandFunctionWrapper : IDtmUiCommandFunction
        {
            #region Fields

            private readonly IDtmUiFunction _uiFunction;
            private readonly ICommandFunction _commandFunction;

            #endregion
            #region Constructor

            public DtmUiCommandFunctionWrapper(object uiCommandFunction)
            {
                if (uiCommandFunction == null)
                {
                    throw new ArgumentNullException("uiCommandFunction");
                }
                _uiFunction = (uiCommandFunction as IDtmUiFunction);
                if (_uiFunction == null)
                {
                    throw new ArgumentException("The DTM UI Command Function should implements the interface IDtmUiFunctionNonModal.", "uiCommandFunction");
                }
                _commandFunction = (uiCommandFunction as ICommandFunction);
                if (_commandFunction == null)
                {
                    throw new ArgumentException("The DTM UI Command Function should implements the interface IDtmUiFunctionModal.", "uiCommandFunction");
                }
            }
            #endregion

            #region IDtmUiFunction Members

            public IAsyncResult BeginInit(
                string dtmRootPath,
                int functionId,
                string initData,
                TypeInfo dtmTypeInfo,
                IDtmUiMessaging dtmUiMessaging,
                UserInfo userInfo,
                IFrame frame,
                CloseMeRequestHandler closeMeRequestCallback,
                Guid invokeId,
                bool showIdentificationArea,
                ProgressCallback progress,
                AsyncCallback callback,
                object asyncState)
            {
                return _uiFunction.BeginInit(dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);
            }

            public void EndInit(IAsyncResult asyncResult)
            {
                _uiFunction.EndInit(asyncResult);
            }

            public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
            {
                return _uiFunction.BeginClose(progress, callback, asyncState);
            }

            public FunctionResult EndClose(IAsyncResult asyncResult)
            {
                return _uiFunction.EndClose(asyncResult);
            }

            public string DtmSystemGuiLabel
            {
                get { return _uiFunction.DtmSystemGuiLabel; }
                set { _uiFunction.DtmSystemGuiLabel = value; }
            }

            public TraceEventType TraceLevel
            {
                get { return _uiFunction.TraceLevel; }
                set { _uiFunction.TraceLevel = value; }
            }

            #endregion
            #region ICommandFunction Members

            /// <summary>
            /// The Begin, Cancel and End calls follow the asynchronous pattern, so the IAsyncResult
            /// returned here is the one to pass to EndExecute or CancelExecute.
            /// </summary>
            public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, AsyncCallback callback, object asyncState)
            {
                return _commandFunction.BeginExecute(functionId, parameters, progress, callback, asyncState);
            }

            public void CancelExecute(IAsyncResult asyncResult)
            {
                _commandFunction.CancelExecute(asyncResult);
            }

            public FunctionResult EndExecute(IAsyncResult asyncResult)
            {
                return _commandFunction.EndExecute(asyncResult);
            }

            #endregion
        }
        #endregion
    }
}
