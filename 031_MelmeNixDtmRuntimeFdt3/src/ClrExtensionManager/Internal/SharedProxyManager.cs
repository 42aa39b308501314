/*
 * Proxy manager that shares one surrogate object loader per pair of .NET Standard major and minor
 * version and temporary flag across all DTMs, plus one in-process LocalObjectLoader.
 * GetObjectLoader picks the local loader when three things hold: the threading model is Suspended,
 * the request is non-temporary, and the DTM supports a version matching the configured one.
 * Otherwise it searches the surrogate loaders. InitializeProxies creates a non-temporary and a
 * temporary loader for each target version, each from its own freshly loaded proxy. Culture
 * changes and disposal go to the local loader and to every surrogate loader.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.InteractionManagement;

using MelmeNix.DtmRuntime.Fdt3.InteractionManagers;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal
{
    internal class SharedProxyManager : BaseAspectsFdt3, IProxyManager, IDisposable
    {
        private readonly DTMThreadingModelEnum _dtmThreadingModel;
        private readonly Version _version;
        /// <summary>
        /// Built in the constructor before the version and threading model are assigned. That order
        /// works because CreateLocalObjectLoader reads neither of them.
        /// </summary>
        private IObjectLoader _localObjectLoader;
        /// <summary>
        /// The temporary flag is part of the key, so each version can hold a temporary and a
        /// non-temporary loader at the same time.
        /// </summary>
        private readonly Dictionary<TargetInfo, IObjectLoader> _objectLoaders;
        private CultureInfo _culture;

        internal SharedProxyManager(IBaseAspects baseAspects, CultureInfo culture, Version version, DTMThreadingModelEnum threadingModel) : base(baseAspects)
        {
            _objectLoaders = new Dictionary<TargetInfo, IObjectLoader>();
            _culture = culture;
            _localObjectLoader = CreateLocalObjectLoader();
            _dtmThreadingModel = threadingModel;
            _version = version;
        }

        public void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
            // The child process manager is not stored. It is passed straight to each loader
            // created here.
            foreach (var clrExtensionManifest in clrExtensionManifests)
            {
                // A failure skips the rest of this manifest, but loaders already added for it
                // remain.
                try
                {
                    foreach (var netStandardVersion in clrExtensionManifest.TargetNetStandardVersions)
                    {
                        var surrogateTarget = new SurrogateTarget(netStandardVersion);
                        // The non-temporary loader is created before the temporary one, and each
                        // call loads its own proxy instance.
                        CreateObjectLoader(childProcessManager, clrExtensionManifest.ProxyAssembly, clrExtensionManifest.ProxyClassName, surrogateTarget, temporary:false);
                        CreateObjectLoader(childProcessManager, clrExtensionManifest.ProxyAssembly, clrExtensionManifest.ProxyClassName, surrogateTarget, temporary: true);
                    }
                }
                catch (Exception ex)
                {
                    var message = string.Format(CultureInfo.InvariantCulture,
                                                DtmRuntimeFdt3Resources.ClrErxtensionManagerCreateObjectLoadersFail,
                                                clrExtensionManifest.ProxyAssembly.Name,
                                                ex.Message);

                    LogEvent(LogEventTypeEnum.Debug, message);
                    continue;
                }

                var addedMessage = string.Format(CultureInfo.InvariantCulture,
                                                 DtmRuntimeFdt3Resources.ClrErxtensionManagerCreateObjectLoadersAdded,
                                                 clrExtensionManifest.ProxyAssembly.Name);

                LogEvent(LogEventTypeEnum.Debug, addedMessage);
            }
        }
        public IObjectLoader GetObjectLoader(DtmObjectLoadingInfo loadingInfo, bool createTemporarySurrogate, bool start, StringBuilder dtmSurrogateCreationMessageBuilder)
        {
            var assemblyInfo = loadingInfo.DtmObjectRef.AssemblyInfo;

            // True when any version the DTM declares matches the configured version on major and
            // minor.
            var createInProcessSurrogate = assemblyInfo.SupportedNetStandardVersions.Any(assemblyVersion => NetStandardVersionCompare.CompareNetStandardVersions(_version, assemblyVersion.NetStandardVersion));

            // For example, with the Suspended model, a DTM declaring 2.0 and a configured version
            // of 2.0, a DTM proxy request uses the local loader. An info builder request is always
            // temporary, so it never does.
            if (_dtmThreadingModel == DTMThreadingModelEnum.Suspended && !createTemporarySurrogate && createInProcessSurrogate)
            {
                dtmSurrogateCreationMessageBuilder.Append("using LocalObjectLoader\n");
                return _localObjectLoader;
            }

            // May return null when no surrogate loader fits. ClrExtensionManager then throws.
            return CreateObjectLoaderProxy(assemblyInfo, createTemporarySurrogate, dtmSurrogateCreationMessageBuilder);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            _culture = culture;

            // The local loader applies culture to the calling thread's UI culture only.
            _localObjectLoader.ChangeCulture(culture);

            foreach (var factoryHolder in _objectLoaders)
            {
                factoryHolder.Value.ChangeCulture(culture);
            }
        }

        public void Dispose()
        {
            ((IDisposable)_localObjectLoader).Dispose();
            _localObjectLoader = null;

            foreach (var factoryHolder in _objectLoaders.Values)
            {
                ((IDisposable)factoryHolder).Dispose();
            }

            _objectLoaders.Clear();
        }

        private IObjectLoader CreateLocalObjectLoader()
        {
            // Builds and initializes an interaction manager at construction time, with a GUI flag
            // that is true only when the resolved environment has one.
            var interactionManagerFactory = new InteractionManagerFactory(this);
            var interactionManager = interactionManagerFactory.Create();

            var environment = IocContainer.Resolve<IEnvironment>(true);

            interactionManager.Initialize(environment.EnvironmentGui != null);

            return new LocalObjectLoader(interactionManager);
        }

        private IObjectLoader CreateObjectLoaderProxy(AssemblyInfo assemblyInfo, bool createTemporarySurrogate, StringBuilder dtmSurrogateCreationMessageBuilder)
        {
            foreach (var targetNetStandard in assemblyInfo.SupportedNetStandardVersions)
            {
                // The DTM's version order takes precedence, and the first version that has a
                // loader with the requested temporary flag wins.
                var proxy = _objectLoaders.FirstOrDefault(pair => NetStandardVersionCompare.CompareNetStandardVersions(pair.Key.NetStandardVersion, targetNetStandard.NetStandardVersion)  && pair.Key.Temporary==createTemporarySurrogate);

                if (proxy.Value != null)
                {
                    dtmSurrogateCreationMessageBuilder.AppendFormat("using supported Net version {0}\n", proxy.Key.NetStandardVersion);
                    return proxy.Value;
                }
            }

            return null;
        }

        private void CreateObjectLoader(IChildProcessManager childProcessManager, AssemblyInfo assemblyInfo, string proxyClassName, SurrogateTarget surrogateTarget, bool temporary)
        {
            var targetInfo = new TargetInfo(surrogateTarget, temporary);

            // A key that already exists is skipped without loading the proxy, so the first
            // manifest for a version and flag wins.
            if (!_objectLoaders.ContainsKey(targetInfo))
            {
                var proxy = ProxyUtility.CreateClrExtensionProxy(this, assemblyInfo, proxyClassName);
                // Configuration and the force-shutdown setting, which defaults to true, are read
                // again for each new loader.
                var serializedConfiguration = DataContractHelper.Serialize(InteractionManagerConfigLoader.LoadConfiguration());
                var forceShutdown = Settings.GetForceShutdownFdt2SurrogateProcess(true);

                var surrogateConfiguration = new SurrogateConfiguration
                {
                    ChildProcessManager = childProcessManager, 
                    InteractionManagerConfiguration =  serializedConfiguration,
                    ForceShutdown = forceShutdown
                };

                var newObjectLoader = proxy.GetObjectLoader(surrogateTarget, surrogateConfiguration);

                _objectLoaders.Add(targetInfo, newObjectLoader);

                // Culture is set after the loader is stored, so the loader stays registered even
                // if this call throws.
                newObjectLoader.ChangeCulture(_culture);
            }
        }

    }
}
