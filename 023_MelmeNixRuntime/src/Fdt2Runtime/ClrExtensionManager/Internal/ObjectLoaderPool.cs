/*
 * Keeps, for one surrogate target, a single CLR extension proxy and a lazily filled map from DTM
 * object identifier to object loader. InitializeProxyPool must run first. It stores the child
 * process manager and culture, and it creates the proxy that GetObjectLoader later asks for new
 * loaders. Each identifier gets a loader on its first request and the same instance after that.
 * Culture changes and disposal are pushed to every loader created so far.
 */
using System.Collections.Generic;
using System.Globalization;
using clrExtension = Fdt.ClrExtension;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal
{
    internal class ObjectLoaderPool : baseAspects.BaseAspects
    {
        #region Private Members

        readonly clrExtension.SurrogateTarget _surrogateTarget;
        /// <summary>
        /// Keyed by the identifier string passed to GetObjectLoader, with one loader per key,
        /// created on first use.
        /// </summary>
        readonly Dictionary<string, clrExtension.IObjectLoader> _surrogateObjectLoaders;
        clrExtension.IClrExtensionProxy _clrExtensionProxy;
        /// <summary>
        /// Remembered so that loaders created after a ChangeCulture call start in the latest
        /// culture.
        /// </summary>
        System.Globalization.CultureInfo _currentCulture;

        #endregion

        #region Private Fields

        clrExtension.IChildProcessManager _childProcessManager;

        #endregion

        #region Constructor

        internal ObjectLoaderPool(baseAspects.BaseAspects baseAspects, clrExtension.SurrogateTarget surrogateTarget)
            : base(baseAspects)
        {
            _surrogateObjectLoaders = new Dictionary<string, clrExtension.IObjectLoader>();
            _surrogateTarget = surrogateTarget;
        }

        #endregion

        #region Internal Methods

        internal void InitializeProxyPool(clrExtension.IChildProcessManager childProcessManager, clrExtension.ClrExtensionManifest clrExtensionManifest, CultureInfo currentCulture)
        {
            _childProcessManager = childProcessManager;
            _currentCulture = currentCulture;

            // One proxy serves the whole pool. It is loaded from the manifest's proxy assembly and
            // class, and a creation failure surfaces as the exception ProxyUtility throws.
            _clrExtensionProxy = ProxyUtility.CreateClrExtensionProxy(
                this,
                clrExtensionManifest.ProxyAssembly,
                clrExtensionManifest.ProxyClassName);
        }

        internal clrExtension.IObjectLoader GetObjectLoader(string dtmObjectIdentifier, System.Text.StringBuilder traceInfo)
        {
            clrExtension.IObjectLoader objectLoader;
            if (!_surrogateObjectLoaders.TryGetValue(dtmObjectIdentifier, out objectLoader))
            {
                clrExtension.SurrogateConfiguration surrogateConfiguration = new clrExtension.SurrogateConfiguration();
                surrogateConfiguration.AppDomainExtensionConfiguration = DataContractHelper.Serialize(Settings.GetAppDomainConfiguration());
                surrogateConfiguration.InteractionManagerConfiguration = null;
                surrogateConfiguration.ForceShutdown = Settings.GetForceShutdownFdt2SurrogateProcess(true);
                surrogateConfiguration.ChildProcessManager = _childProcessManager;

                // create and configure object loader
                objectLoader = _clrExtensionProxy.GetObjectLoader(_surrogateTarget, surrogateConfiguration);
                // The loader is cached before the culture call, so if ChangeCulture throws, the
                // loader stays in the map and later calls return it without retrying the culture
                // change.
                _surrogateObjectLoaders.Add(dtmObjectIdentifier, objectLoader);

                // change culture as appropriate
                objectLoader.ChangeCulture(_currentCulture);
            }

            // done
            return objectLoader;
        }

        internal void ChangeCulture(System.Globalization.CultureInfo culture)
        {
            _currentCulture = culture;
            foreach (clrExtension.IObjectLoader surrogateObjectLoader in _surrogateObjectLoaders.Values)
            {
                surrogateObjectLoader.ChangeCulture(culture);
            }
        }

        internal void Dispose()
        {
            foreach (clrExtension.IObjectLoader surrogateObjectLoader in _surrogateObjectLoaders.Values)
            {
                surrogateObjectLoader.Dispose();
            }

            // Because the map is cleared, a later GetObjectLoader call creates new loaders through
            // the proxy the pool still holds instead of returning disposed ones.
            _surrogateObjectLoaders.Clear();
        }

        #endregion
    }
}
