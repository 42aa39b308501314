/*
 * Loads DTM objects (DTMs, info builders, UI functions and static functions) inside separate
 * application domains and hands back local proxies wrapped in lifetime wrappers. GetObjectLoader
 * picks or creates a remote object loader according to the configured creation mode. Every new
 * domain and loader is recorded so that Dispose can dispose the loaders and then unload the
 * domains. Each UI function proxy's Id is mapped to the loader that created it, so later
 * host-window, client-window and close calls go back to the same domain. Host windows are kept in
 * a list and found by their HostWindowReference.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using AppDomainExtension.Configuration;
using AppDomainExtension.Hosting;
using AppDomainExtension.Proxy;
using AppDomainExtension.ObjectLoader;
using AppDomainExtension.LifetimeWrapper;
using Fdt.Dtm.Ui;
using Fdt.FrameComponent.Utilities;
using AppDomainExtension.Carriers.Parameter;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement.Configuration;
using UiFunction = AppDomainExtension.Hosting.UiFunction;

namespace AppDomainExtension
{
    public sealed class AppDomainExtensionManager : IObjectLoader, IDisposable
    {
        /// <summary>
        /// Created lazily, and only in SharedAppDomain mode; CleanupObjectLoaders disposes it and
        /// resets it to null.
        /// </summary>
        private IAppDomainObjectLoader _sharedAppDomainObjectLoader;
        /// <summary>
        /// Every domain created by CreateNewAppDomainAndLoader is added here. UnloadAppDomains
        /// copies and clears this list, then unloads each domain.
        /// </summary>
        private readonly List<AppDomain> _appDomains = new List<AppDomain>();
        private readonly List<IAppDomainObjectLoader> _objectLoaders = new List<IAppDomainObjectLoader>();
        private readonly object _loadersLock = new object();
        /// <summary>
        /// Used only in OneAppDomainPerDtm mode. Keys are root paths as they arrive, before a
        /// marshaller rewrites them. The default comparer is ordinal, so paths that differ only in
        /// case get separate domains, and a null path throws.
        /// </summary>
        private readonly Dictionary<string, IAppDomainObjectLoader> _dtmRootPathObjectLoaderMap = new Dictionary<string, IAppDomainObjectLoader>();
        /// <summary>
        /// Filled by CreateDtmUiFunctionProxy. Lookups with an Id missing from the map throw
        /// KeyNotFoundException, except in CreateHostWindow, which checks first.
        /// </summary>
        private readonly Dictionary<Guid, IAppDomainObjectLoader> _uiFunctionObjectLoaderMap = new Dictionary<Guid, IAppDomainObjectLoader>();
        /// <summary>
        /// Holds host windows from CreateHostWindow until CloseDtmUserInterface removes them; the
        /// other host-window methods search it by reference value.
        /// </summary>
        private readonly List<UiFunction> _localUiFunctions = new List<UiFunction>();
        private readonly AppDomainExtensionConfiguration _configuration;
        private readonly InteractionManagerConfiguration _interactionManagerConfiguration;
        /// <summary>
        /// Null when the manager is built through the configuration-only constructor.
        /// </summary>
        private readonly IUiHost _localUiHost;
        /// <summary>
        /// Reads the configuration from a file beside this assembly, or uses defaults when that
        /// fails.
        /// </summary>
        public AppDomainExtensionManager(IUiHost localUiHost)
            : this(localUiHost, ReadConfiguration())
        {
        }

        public AppDomainExtensionManager(IUiHost localUiHost, AppDomainExtensionConfiguration configuration)
        {
            _configuration = configuration;
            _localUiHost = localUiHost;
            InitializeAppDomainExtensionManager();
        }

        /// <summary>
        /// No local UI host is supplied, so UiFunction instances created by CreateHostWindow get a
        /// null host.
        /// </summary>
        public AppDomainExtensionManager(AppDomainExtensionConfiguration appDomainExtensionConfiguration, InteractionManagerConfiguration interactionManagerConfiguration)
            : this(null, appDomainExtensionConfiguration, interactionManagerConfiguration)
        {
        }

        public AppDomainExtensionManager(IUiHost localUiHost, AppDomainExtensionConfiguration appDomainExtensionConfiguration, InteractionManagerConfiguration interactionManagerConfiguration)
        {
            _configuration = appDomainExtensionConfiguration;
            _interactionManagerConfiguration = interactionManagerConfiguration;
            _localUiHost = localUiHost;
            InitializeAppDomainExtensionManager();
        }

        /// <summary>
        /// Example: in OneAppDomainPerFdtObject mode, three proxy calls create three domains, while
        /// in SharedAppDomain mode they share one. Any other mode value throws
        /// NotSupportedException.
        /// </summary>
        private IAppDomainObjectLoader GetObjectLoader(string dtmRootPath)
        {
            switch (_configuration.AppDomainCreationMode)
            {
                case AppDomainCreationMode.SharedAppDomain:
                    return _sharedAppDomainObjectLoader ?? (_sharedAppDomainObjectLoader = CreateNewAppDomainAndLoader());
                case AppDomainCreationMode.OneAppDomainPerFdtObject:
                    return CreateNewAppDomainAndLoader();
                case AppDomainCreationMode.OneAppDomainPerDtm:
                    return FindObjectLoaderOrCreateNew(dtmRootPath);
            }
            throw new NotSupportedException();
        }

        /// <summary>
        /// The first call for a root path creates a domain and a loader. Later calls with the
        /// identical string reuse them.
        /// </summary>
        private IAppDomainObjectLoader FindObjectLoaderOrCreateNew(string dtmRootPath)
        {
            IAppDomainObjectLoader objectLoader;
            if (_dtmRootPathObjectLoaderMap.TryGetValue(dtmRootPath, out objectLoader))
            {
                return objectLoader;
            }
            objectLoader = CreateNewAppDomainAndLoader();
            _dtmRootPathObjectLoaderMap.Add(dtmRootPath, objectLoader);
            return objectLoader;
        }

        /// <summary>
        /// Builds a new domain that copies this domain's setup, then instantiates
        /// AppDomainObjectLoader inside it, which gives back a cross-domain reference.
        /// </summary>
        private IAppDomainObjectLoader CreateNewAppDomainAndLoader()
        {
            // The setup of this domain is passed on as the .NET Framework does by itself; Mono would
            // base the new domain in the process's default domain instead.
            var appDomain = AppDomain.CreateDomain("AppDomainExtensionManager", null, AppDomain.CurrentDomain.SetupInformation);
            // The domain is recorded before the loader is created. If CreateInstanceAndUnwrap or
            // Initialize throws, the domain is still unloaded on Dispose.
            lock (_objectLoaders)
            {
                _appDomains.Add(appDomain);
            }
            var objectLoader = (IAppDomainObjectLoader) appDomain.CreateInstanceAndUnwrap(
                typeof(AppDomainObjectLoader).Assembly.FullName,
                typeof(AppDomainObjectLoader).FullName);

            // The loader is initialized with a carrier built from the interaction manager
            // configuration before any marshaller is requested from it.
            objectLoader.Initialize(ParameterCarrierFactory.Create(_interactionManagerConfiguration));
            lock (_objectLoaders)
            {
                _objectLoaders.Add(objectLoader);
            }
            return objectLoader;
        }

        /// <summary>
        /// Loaders are disposed first, while their domains are still loaded; calls into an unloaded
        /// domain throw AppDomainUnloadedException.
        /// </summary>
        public void Dispose()
        {
            CleanupObjectLoaders();
            UnloadAppDomains();
        }

        /// <summary>
        /// The object reference is wrapped in a carrier, and the marshaller is created in the
        /// domain chosen for the incoming root path. The marshaller may rewrite the path through
        /// ref, and the new value is stored back into dtmLoadingInfo for the caller. The other
        /// Create*Proxy methods follow the same steps.
        /// </summary>
        public IDtm CreateDtmProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            var dtmRootPath = dtmLoadingInfo.DtmRootPath;
            var dtmRefCarrier = ParameterCarrierFactory.Create(dtmLoadingInfo.DtmObjectRef);

            var dtmMarshaller = GetObjectLoader(dtmRootPath).CreateDtmMarshaller(ref dtmRootPath, dtmRefCarrier);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            var proxy = new DtmProxy(dtmMarshaller);

            return new DtmLifetimeWrapper(proxy);
        }

        public IDtmInfoBuilder CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            var dtmRootPath = dtmLoadingInfo.DtmRootPath;
            var dtmInfoRefCarrier = ParameterCarrierFactory.Create(dtmLoadingInfo.DtmObjectRef);

            var dtmInfoBuilderMarshaller = GetObjectLoader(dtmRootPath).CreateDtmInfoBuilderMarshaller(ref dtmRootPath, dtmInfoRefCarrier);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            var proxy = new DtmInfoBuilderProxy(dtmInfoBuilderMarshaller);

            return new DtmInfoBuilderLifetimeWrapper(proxy);
        }

        /// <summary>
        /// Picks the proxy and wrapper from the remoteable interfaces the marshaller implements.
        /// The non-modal check runs first, so a marshaller that is both non-modal and modal becomes
        /// dual-mode. After that come modal-only, then control function, then the plain proxy.
        /// </summary>
        public IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            var dtmRootPath = dtmLoadingInfo.DtmRootPath;
            var uiFunctionRefCarrier = ParameterCarrierFactory.Create(dtmLoadingInfo.DtmObjectRef);
            var objectLoader = GetObjectLoader(dtmRootPath);
            var marshaller = objectLoader.CreateDtmUiFunctionMarshaller(ref dtmRootPath, uiFunctionRefCarrier);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;

            DtmUiFunctionProxy proxy;
            DtmUiFunctionLifetimeWrapper wrapper;
            var nonModalMarshaller = marshaller as IDtmUiFunctionNonModalRemoteable;
            if (nonModalMarshaller != null)
            {
                if (nonModalMarshaller is IDtmUiFunctionModalRemoteable)
                {
                    proxy = new DtmUiFunctionDualModeProxy(nonModalMarshaller);
                    wrapper = new DtmUiFunctionDualModeLifetimeWrapper((DtmUiFunctionDualModeProxy) proxy);
                }
                else
                {
                    proxy = new DtmUiFunctionNonModalProxy(nonModalMarshaller);
                    wrapper = new DtmUiFunctionNonModalLifetimeWrapper((DtmUiFunctionNonModalProxy) proxy);
                }
            }
            else if (marshaller is IDtmUiFunctionModalRemoteable)
            {
                proxy = new DtmUiFunctionModalProxy((IDtmUiFunctionModalRemoteable) marshaller);
                wrapper = new DtmUiFunctionModalLifetimeWrapper((DtmUiFunctionModalProxy) proxy);
            }
            else if (marshaller is IDtmUiControlFunctionRemoteable)
            {
                proxy = new DtmUiControlFunctionProxy((IDtmUiControlFunctionRemoteable)marshaller);
                wrapper = new DtmUiControlFunctionLifetimeWrapper((DtmUiControlFunctionProxy)proxy);
            }
            else
            {
                proxy = new DtmUiFunctionProxy(marshaller);
                wrapper = new DtmUiFunctionLifetimeWrapper(proxy);
            }

            // Disposing the wrapper later closes control-function marshallers in their domain
            // through DtmUiFunctionDisposed.
            wrapper.Disposed += DtmUiFunctionDisposed;
            
            // The loader is kept by proxy Id so that later UI calls reach the same domain.
            // Dictionary.Add throws if the Id is already present.
            _uiFunctionObjectLoaderMap.Add(proxy.Id, objectLoader);

            return wrapper;
        }

        /// <summary>
        /// Every wrapper built above derives from DtmUiFunctionLifetimeWrapper, so the cast holds.
        /// The handler unsubscribes itself first, so it runs once per wrapper. Only
        /// control-function marshallers are closed in the remote domain.
        /// </summary>
        private void DtmUiFunctionDisposed(object sender, EventArgs eventArgs)
        {
            var lifetimeWrapper = (DtmUiFunctionLifetimeWrapper) sender;
            lifetimeWrapper.Disposed -= DtmUiFunctionDisposed;
            var proxy = lifetimeWrapper.Proxy;
            var wrappedUiFunction = proxy.WrappedMarshaller as IDtmUiControlFunctionRemoteable;
            if (wrappedUiFunction != null)
            {
                var objectLoader = _uiFunctionObjectLoaderMap[proxy.Id];
                objectLoader.Close(wrappedUiFunction);
            }
        }

        public IStaticFunction CreateStaticFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            var dtmRootPath = dtmLoadingInfo.DtmRootPath;
            var staticFunctionRefCarrier = ParameterCarrierFactory.Create(dtmLoadingInfo.DtmObjectRef);

            var staticFunctionMarshaller = GetObjectLoader(dtmRootPath).CreateStaticFunctionMarshaller(ref dtmRootPath, staticFunctionRefCarrier);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            var proxy = new StaticFunctionProxy(staticFunctionMarshaller);

            return new StaticFunctionLifetimeWrapper(proxy);
        }

        /// <summary>
        /// Accepts only wrappers whose proxy Id is in the map, that is, UI functions created by
        /// this manager. The host window is built through the local UI host, and the new
        /// UiFunction's reference is returned.
        /// </summary>
        public HostWindowReference CreateHostWindow(HostWindowConfiguration hostWindowConfiguration, HostWindowCloseRequest closeRequestHandler, IDtmUiFunction dtmUiFunction, IUiStatusFacade uiStatus)
        {
            var function = dtmUiFunction as DtmUiFunctionLifetimeWrapper;
            var proxy = function != null ? function.Proxy : null;
            if (proxy != null && _uiFunctionObjectLoaderMap.ContainsKey(proxy.Id))
            {
                var objectLoader = _uiFunctionObjectLoaderMap[proxy.Id];
                var uiFunction = new UiFunction(objectLoader, _localUiHost, proxy);
                uiFunction.Create(hostWindowConfiguration, closeRequestHandler, uiStatus);
                _localUiFunctions.Add(uiFunction);

                return uiFunction.Id;
            }
            throw new ArgumentException("DTM UI Function proxy was not created by this AppDomainExtensionManager", "dtmUiFunction");
        }

        public void ShowHostWindow(HostWindowReference hostWindowReference)
        {
            // Matches on the reference value. An unknown reference throws ArgumentException, with
            // the parameter name as its message.
            var uiFunction = _localUiFunctions.FirstOrDefault(it => it.Id.Reference == hostWindowReference.Reference);
            if (uiFunction == null)
            {
                throw new ArgumentException("hostWindowReference");
            }
            uiFunction.Show();
        }

        /// <summary>
        /// Same as ShowHostWindow, but returns the handle of the child window created in the remote
        /// domain.
        /// </summary>
        public IntPtr ShowHostWindowEx(HostWindowReference hostWindowReference)
        {
            var uiFunction = _localUiFunctions.FirstOrDefault(it => it.Id.Reference == hostWindowReference.Reference);
            if (uiFunction == null)
            {
                throw new ArgumentException("hostWindowReference");
            }
            return uiFunction.Show();
        }

        /// <summary>
        /// Asks the UI function's loader to create the control window in the remote domain and
        /// returns its handle.
        /// </summary>
        public IntPtr CreateClientWindow(IDtmUiControlFunction dtmUiControlFunction)
        {
            var function = dtmUiControlFunction as DtmUiControlFunctionLifetimeWrapper;
            var proxy = function != null ? function.Proxy : null;
            if (proxy == null)
            {
                throw new ApplicationException("The UI Function should be a proxy here.");
            }

            var marshaller = (IDtmUiControlFunctionRemoteable) proxy.WrappedMarshaller;
            var objectLoader = _uiFunctionObjectLoaderMap[proxy.Id];
            var hwndRemoteChild = objectLoader.CreateClientWindow(marshaller);
            return hwndRemoteChild;
        }

        /// <summary>
        /// The entry is removed before closing, so the reference cannot be found again even if
        /// Close throws.
        /// </summary>
        public void CloseDtmUserInterface(HostWindowReference hostWindowReference)
        {
            var uiFunction = _localUiFunctions.FirstOrDefault(it => it.Id.Reference == hostWindowReference.Reference);
            if (uiFunction == null)
            {
                throw new ArgumentException("hostWindowReference");
            }
            _localUiFunctions.Remove(uiFunction);
            uiFunction.Close();
        }

        public void RequestFocus(HostWindowReference hostWindowReference)
        {
            var uiFunction = _localUiFunctions.FirstOrDefault(it => it.Id.Reference == hostWindowReference.Reference);
            if (uiFunction == null)
            {
                throw new ArgumentException("hostWindowReference");
            }
            uiFunction.Window.RequestFocus();
        }

        /// <summary>
        /// This operation and CreateStaticFunction2Proxy always throw NotSupportedException.
        /// </summary>
        public void ChangeCulture(CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        public IStaticFunction2 CreateStaticFunction2Proxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// The control of a UI function in another domain is a child window of that domain; its
        /// handle is returned.
        /// </summary>
        public object CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            // The cast throws InvalidCastException for UI functions that are not control
            // functions.
            return CreateClientWindow((IDtmUiControlFunction)dtmUiFunction);
        }

        /// <summary>
        /// Closes the marshaller in its domain without disposing the wrapper. The cast throws if
        /// the argument is not one of this manager's lifetime wrappers.
        /// </summary>
        public void CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            var proxy = ((DtmUiFunctionLifetimeWrapper)dtmUiFunction).Proxy;
            var objectLoader = _uiFunctionObjectLoaderMap[proxy.Id];
            objectLoader.Close(proxy.WrappedMarshaller);
        }

        /// <summary>
        /// Any exception while locating, reading or deserializing the file is swallowed. The result
        /// is then a default configuration whose creation mode is the enum's default value.
        /// </summary>
        private static AppDomainExtensionConfiguration ReadConfiguration()
        {
            try
            {
                var configPath = GetConfigPath();
                if (File.Exists(configPath))
                {
                    var content = File.ReadAllText(configPath);
                    return DataContractHelper.Deserialize<AppDomainExtensionConfiguration>(content);
                }
            }
            catch (Exception)
            {
            }
            return new AppDomainExtensionConfiguration();
        }

        /// <summary>
        /// Example: an assembly named Lib loaded from directory D gives D/Lib.config. Without a
        /// directory, the bare file name is resolved against the current directory.
        /// </summary>
        private static string GetConfigPath()
        {
            var assembly = Assembly.GetExecutingAssembly();
            var configPath = assembly.GetName().Name + ".config";
            var assemblyDirectory = Path.GetDirectoryName(assembly.Location);
            if (assemblyDirectory != null)
            {
                configPath = Path.Combine(assemblyDirectory, configPath);
            }
            return configPath;
        }

        /// <summary>
        /// The list is copied and cleared under the lock, and each loader is disposed outside it,
        /// so remote Dispose calls never run while the lock is held.
        /// </summary>
        private void CleanupObjectLoaders()
        {
            if (_sharedAppDomainObjectLoader != null)
            {
                _sharedAppDomainObjectLoader.Dispose();
                _sharedAppDomainObjectLoader = null;
            }
            List<IAppDomainObjectLoader> objectLoaders;
            lock (_loadersLock)
            {
                objectLoaders = new List<IAppDomainObjectLoader>(_objectLoaders);
                _objectLoaders.Clear();
            }
            foreach (var objectLoader in objectLoaders)
            {
                objectLoader.Dispose();
            }
        }

        /// <summary>
        /// Same copy-and-clear pattern as CleanupObjectLoaders, but for the domains.
        /// </summary>
        private void UnloadAppDomains()
        {
            List<AppDomain> appDomains;
            lock (_loadersLock)
            {
                appDomains = new List<AppDomain>(_appDomains);
                _appDomains.Clear();
            }
            // Released lifetime wrappers disconnect their proxies in the domains from the finalizer
            // thread; Mono's unload waits forever for a finalizer thread it caught inside the domain,
            // so those finalizers run before the domains go.
            GC.Collect();
            GC.WaitForPendingFinalizers();
            foreach (var appDomain in appDomains)
            {
                AppDomain.Unload(appDomain);
            }
        }

        /// <summary>
        /// Hooks this domain's assembly resolution so that names of already loaded assemblies
        /// resolve.
        /// </summary>
        private void InitializeAppDomainExtensionManager()
        {
            AppDomain.CurrentDomain.AssemblyResolve += CurrentDomainOnAssemblyResolve;
        }

        /// <summary>
        /// Returns only an assembly already loaded in this domain whose full name equals the
        /// requested name exactly. Otherwise it returns null, and the runtime's load fails.
        /// </summary>
        private Assembly CurrentDomainOnAssemblyResolve(object sender, ResolveEventArgs args)
        {
            var assemblies = AppDomain.CurrentDomain.GetAssemblies();
            var assembly = assemblies.FirstOrDefault(a => a.GetName().FullName == args.Name);
            return assembly;
        }
    }
}
