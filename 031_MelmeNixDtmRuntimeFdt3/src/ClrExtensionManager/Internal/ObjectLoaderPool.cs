/*
 * Holds one CLR extension proxy for a single surrogate target and caches the object loaders it
 * creates, one per DTM proxy identifier. InitializeProxyPool must run before GetObjectLoader,
 * because it loads the proxy that produces the loaders. Each new loader is given the stored
 * culture as soon as it is cached. ChangeCulture updates the stored culture and every cached
 * loader, and Dispose disposes the cached loaders and empties the cache.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement;

using MelmeNix.DtmRuntime.Fdt3.InteractionManagers;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal
{
    internal class ObjectLoaderPool : BaseAspectsFdt3
    {
        private readonly SurrogateTarget _surrogateTarget;
        /// <summary>
        /// Keys use the default string comparer, which is ordinal and case-sensitive. Identifiers
        /// that differ only in case therefore get separate loaders.
        /// </summary>
        private readonly Dictionary<string, IObjectLoader> _objectLoaders;
        private IClrExtensionProxy _proxyObject;
        private CultureInfo _culture;
        private IChildProcessManager _childProcessManager;

        internal ObjectLoaderPool(IBaseAspects baseAspects, SurrogateTarget surrogateTarget) : base(baseAspects)
        {
            _objectLoaders = new Dictionary<string, IObjectLoader>();
            _surrogateTarget = surrogateTarget;
        }

        internal void InitializeProxyPool(IChildProcessManager childProcessManager, ClrExtensionManifest clrExtensionManifest, CultureInfo culture)
        {
            _childProcessManager = childProcessManager;
            _culture = culture;
            _proxyObject = ProxyUtility.CreateClrExtensionProxy(this, clrExtensionManifest.ProxyAssembly, clrExtensionManifest.ProxyClassName);
        }

        internal IObjectLoader GetObjectLoader(string dtmProxyId, StringBuilder dtmSurrogateCreationMessageBuilder)
        {
            // A cache hit returns the existing loader unchanged. Only a miss reads settings and
            // asks the proxy for a new loader.
            if (!_objectLoaders.TryGetValue(dtmProxyId, out var objectLoader))
            {
                // The interaction manager configuration is loaded and serialized again for every
                // new loader. The force-shutdown setting defaults to true.
                var serializedConfiguration = DataContractHelper.Serialize(InteractionManagerConfigLoader.LoadConfiguration());
                var forceShutdown = Settings.GetForceShutdownFdt2SurrogateProcess(true);

                var surrogateConfiguration = new SurrogateConfiguration
                {
                    InteractionManagerConfiguration = serializedConfiguration, 
                    ForceShutdown = forceShutdown,
                    ChildProcessManager = _childProcessManager
                };

                objectLoader = _proxyObject.GetObjectLoader(_surrogateTarget, surrogateConfiguration);

                _objectLoaders.Add(dtmProxyId, objectLoader);

                // The loader is cached before its culture is set, so if ChangeCulture throws, the
                // loader still stays in the pool.
                objectLoader.ChangeCulture(_culture);
            }

            return objectLoader;
        }

        internal void ChangeCulture(CultureInfo culture)
        {
            _culture = culture;

            foreach (var factoryHolder in _objectLoaders.Values)
            {
                factoryHolder.ChangeCulture(culture);
            }
        }

        internal void Dispose()
        {
            // Each cached loader must implement IDisposable, because the cast throws otherwise.
            foreach (var objectLoader in _objectLoaders.Values)
            {
                ((IDisposable)objectLoader).Dispose();
            }

            _objectLoaders.Clear();
        }

    }
}
