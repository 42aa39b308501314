/*
 * Caches object loaders for one surrogate target, keyed by a lookup string, all obtained from a
 * single CLR extension proxy built from an extension manifest. InitializeProxyPool must run first:
 * it creates the proxy and records the child process manager and the culture. GetObjectLoader then
 * creates a loader on the first request for a key and returns the cached one afterwards. Culture
 * changes reach every cached loader, and Dispose releases them all.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using MelmeNix.DtmRuntime.Fdt2.InteractionManagers;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using Fdt.ClrExtension;
using Fdt.InteractionManager;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using IObjectLoader = Fdt.ClrExtension.IObjectLoader;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal
{
    internal class ObjectLoaderPool : BaseAspectsFdt2
    {
        private readonly Dictionary<string, IObjectLoader> mObjectLoaders;
        private readonly SurrogateTarget mSurrogateTarget;
        private IClrExtensionProxy mClrExtensionProxy;
        private CultureInfo mCurrentCulture;
        private IChildProcessManager mChildProcessManager;

        internal ObjectLoaderPool(IBaseAspects aspects, SurrogateTarget surrogateTarget) : base(aspects)
        {
            mObjectLoaders = new Dictionary<string, IObjectLoader>();
            mSurrogateTarget = surrogateTarget;
        }

        internal void InitializeProxyPool(IChildProcessManager childProcessManager, ClrExtensionManifest extension, CultureInfo cultureInfo)
        {
            mChildProcessManager = childProcessManager;
            mCurrentCulture = cultureInfo;
            mClrExtensionProxy = ProxyUtility.CreateClrExtensionProxy(this, extension.ProxyAssembly, extension.ProxyClassName);
        }

        internal IObjectLoader GetObjectLoader(string lookupKey, StringBuilder traceLog)
        {
            IObjectLoader objectLoader;
            if (!mObjectLoaders.TryGetValue(lookupKey, out objectLoader))
            {
                // The surrogate configuration is built only on a cache miss. It serializes the
                // app-domain and interaction manager configurations and reads the force-shutdown
                // setting, with true passed as the lookup default.
                var appDomainConfig = DataContractHelper.Serialize(InternalFactoryFdt2.GetAppDomainConfiguration(this));
                var interactionManagerConfig = DataContractHelper.Serialize(InteractionManagerConfigLoader.LoadConfiguration());
                var forceShutdown = Settings.GetForceShutdownFdt2SurrogateProcess(true);

                var config = new SurrogateConfiguration
                                 {
                                     AppDomainExtensionConfiguration = appDomainConfig,
                                     InteractionManagerConfiguration = interactionManagerConfig,
                                     ForceShutdown = forceShutdown,
                                     ChildProcessManager = (Fdt.ClrExtension.IChildProcessManager)mChildProcessManager
                                 };
                // Throws NullReferenceException if InitializeProxyPool has not set
                // mClrExtensionProxy.
                objectLoader = mClrExtensionProxy.GetObjectLoader(mSurrogateTarget, config);
                mObjectLoaders.Add(lookupKey, objectLoader);
                // A new loader gets the current culture at once, because ChangeCulture only
                // reaches loaders already in the cache.
                objectLoader.ChangeCulture(mCurrentCulture);
            }

            return objectLoader;
        }

        internal void ChangeCulture(CultureInfo cultureInfo)
        {
            mCurrentCulture = cultureInfo;

            foreach (var loader in mObjectLoaders.Values)
            {
                loader.ChangeCulture(cultureInfo);
            }
        }

        internal void Dispose()
        {
            // Each loader is cast to IDisposable and disposed before the cache is emptied.
            foreach (var pool in mObjectLoaders.Values)
            {
                ((IDisposable)pool).Dispose();
            }
            mObjectLoaders.Clear();
        }
    }
}
