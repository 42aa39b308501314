/*
 * Routes DTM object loading to per-target pools of surrogate object loaders. InitializeProxies
 * builds one ObjectLoaderPool for each distinct CLR version and platform named in the extension
 * manifests. GetObjectLoader picks a pool from the DTM assembly's supported CLR versions and
 * platform. It then asks that pool for the loader keyed by the identifier function given to the
 * constructor, so DTMs that yield the same identifier share a loader. Culture changes and disposal
 * fan out through every pool to its loaders.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Fdt.ClrExtension;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Resources;
using baseAspects;
using clrExtension = Fdt.ClrExtension;
using dataTransformers = Fdt.Interfaces.DataTransformers;
using deployment = Fdt.Deployment;
using exceptions = Fdt.Exceptions;
using fdt2RuntimeInterop = MelmeNix.Runtime.FdtInterop;
using ioManagement = Fdt.InteractionManagement;


namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal
{
    /// <summary>
    /// ClrExtensionManager, pool proxy version.
    /// </summary>
    internal class PoolProxyManager : BaseAspects, IProxyManager
    {
        #region Private Members

        /// <summary>
        /// Keys always carry Temporary set to false here, so in effect a pool is identified by CLR
        /// version plus platform. Only the first manifest that names a target creates its pool.
        /// </summary>
        readonly Dictionary<TargetInfo, ObjectLoaderPool> _proxyPools;
        /// <summary>
        /// Maps loading info to the key used inside a pool. GeDtmObjectIdentifier and
        /// GetDtmTypeIdentifier both fit this signature.
        /// </summary>
        readonly Func<DtmObjectLoadingInfo, string> _dtmObjectIdentifier;
        CultureInfo _currentCulture;
        /// <summary>
        /// Set by InitializeProxies before any pool is created, then handed to each pool for its
        /// surrogate configuration.
        /// </summary>
        IChildProcessManager _childProcessManager;

        #endregion

        #region Constructors

        internal PoolProxyManager(BaseAspects baseAspects, CultureInfo currentCulture, Func<DtmObjectLoadingInfo, string> dtmObjectIdentifier)
            : base(baseAspects)
        {
            if (dtmObjectIdentifier == null)
            {
                throw new ArgumentNullException("dtmObjectIdentifier");
            }

            _proxyPools = new Dictionary<TargetInfo, ObjectLoaderPool>();
            _currentCulture = currentCulture;
            _dtmObjectIdentifier = dtmObjectIdentifier;
        }

        #endregion

        #region IProxyManager members

        public void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
            _childProcessManager = childProcessManager;

            // A failing manifest is logged and skipped. Pools it already created for earlier
            // target CLRs stay registered. The 'added' message is logged only when every target of
            // the manifest went through.
            foreach (ClrExtensionManifest clrExtensionManifest in clrExtensionManifests)
            {
                try
                {
                    // Create a surrogate specified in the capability descriptor.
                    foreach (deployment.TargetCLR supportedClrVersion in clrExtensionManifest.TargetCLRVersions)
                    {
                        SurrogateTarget surrogateTarget = new SurrogateTarget(supportedClrVersion, clrExtensionManifest.TargetPlatformSupport);
                        AddSurrogateObjectLoader(clrExtensionManifest, surrogateTarget);
                    }
                }
                catch (Exception ex)
                {
                    string message = string.Format(
                        CultureInfo.InvariantCulture,
                        CommChannelContainerResources.ClrErxtensionManagerCreateObjectLoadersFail,
                        clrExtensionManifest.ProxyAssembly.Name, ex.Message);
                    LogEvent(LogEventTypeEnum.fdtInfo, message);

                    continue;
                }

                // done
                string message1 = string.Format(
                    CultureInfo.InvariantCulture,
                    CommChannelContainerResources.ClrErxtensionManagerCreateObjectLoadersAdded,
                    clrExtensionManifest.ProxyAssembly.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message1);
            }
        }

        public IObjectLoader GetObjectLoader(DtmObjectLoadingInfo objectLoadingInfo, bool temporary, bool isUiObject, StringBuilder traceInfo)
        {
            ObjectLoaderPool proxyPool = null;
            deployment.AssemblyInfo assemblyInfo = objectLoadingInfo.DtmObjectRef.AssemblyInfo;

            // find proxy pool with matching clr version and platform
            foreach (deployment.TargetCLR supportedClrVersion in assemblyInfo.SupportedCLRVersions)
            {
                proxyPool = FindProxy(supportedClrVersion.CLRVersionNumber, assemblyInfo.SupportedTargetPlatform);
                if (proxyPool != null)
                {
                    break;
                }
            }

            // return on request
            return proxyPool?.GetObjectLoader(_dtmObjectIdentifier(objectLoadingInfo), traceInfo);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            _currentCulture = culture;
            // The culture is stored so that pools created by a later InitializeProxies call start
            // in it.
            foreach (KeyValuePair<TargetInfo, ObjectLoaderPool> proxyPool in _proxyPools)
            {
                proxyPool.Value.ChangeCulture(culture);
            }
        }

        public void Dispose()
        {
            // shutdown all proxies
            foreach (ObjectLoaderPool objectLoaderPool in _proxyPools.Values)
            {
                objectLoaderPool.Dispose();
            }

            _proxyPools.Clear();

        }

        #endregion

        #region Private Methods

        #region Static utilities

        /// <summary>
        /// Instance-level key. It is the DTM system tag when one is set, otherwise a value derived
        /// from the assembly location.
        /// </summary>
        internal static string GeDtmObjectIdentifier(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return GeDtmInstanceIdentifier(objectLoadingInfo);
        }

        /// <summary>
        /// Type-level key. It is the DTM type id in 'D' format (hyphenated hex groups), or the DTM
        /// root path when the id is Guid.Empty.
        /// </summary>
        internal static string GetDtmTypeIdentifier(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return objectLoadingInfo.DtmTypeId != Guid.Empty ? objectLoadingInfo.DtmTypeId.ToString("D") : objectLoadingInfo.DtmRootPath;
        }

        static string GeDtmInstanceIdentifier(DtmObjectLoadingInfo objectLoadingInfo)
        {
            Guid systemTag = objectLoadingInfo.DtmSystemTag;
            // The 'N' format writes the tag as 32 hex digits without hyphens.
            return systemTag != Guid.Empty ? systemTag.ToString("N") : GetAssemblyIdentifier(objectLoadingInfo);
        }

        /// <summary>
        /// Uses the directory that holds the DTM assembly, so DTMs deployed side by side in one
        /// folder share a key. Example: the path C:\Dtms\Valve\Valve.dll yields C:\Dtms\Valve. A
        /// path with no file-name part, such as one ending in a separator, falls through to
        /// DtmRootPath. A path that the Path methods reject as malformed or too long is returned
        /// unchanged.
        /// </summary>
        static string GetAssemblyIdentifier(DtmObjectLoadingInfo objectLoadingInfo)
        {
            // has assembly path?
            Uri assemblyInfoPath = objectLoadingInfo.DtmObjectRef.AssemblyInfo.Path;
            // The null-conditional check covers both a missing Path and a missing OriginalString.
            if (assemblyInfoPath?.OriginalString != null)
            {
                string path = assemblyInfoPath.OriginalString;

                // try to use path component
                if (!string.IsNullOrEmpty(path))
                {
                    try
                    {
                        string name = System.IO.Path.GetFileName(path);
                        if (!string.IsNullOrEmpty(name))
                        {
                            return System.IO.Path.GetDirectoryName(path);
                        }
                    }
                    catch (ArgumentException)
                    {
                        // incorrect Path value
                        return path;
                    }
                    catch (System.IO.PathTooLongException)
                    {
                        // incorrect Path value
                        return path;
                    }
                }
            }

            // fallback to DTM root path as assembly identity
            return objectLoadingInfo.DtmRootPath;
        }

        #endregion

        #region Object Loader Management

        /// <summary>
        /// Duplicate targets across manifests are ignored, so the first manifest naming a CLR
        /// version and platform supplies that pool's proxy. The pool is initialized before it is
        /// added, so a proxy creation failure leaves no entry in the map.
        /// </summary>
        void AddSurrogateObjectLoader(ClrExtensionManifest clrExtensionManifest, SurrogateTarget surrogateTarget)
        {
            // determine target info
            TargetInfo targetInfo = new TargetInfo(surrogateTarget, false);

            // is proxy already matching?
            if (_proxyPools.ContainsKey(targetInfo))
            {
                return;
            }

            // create proxy pool
            ObjectLoaderPool objectLoaderPool = new ObjectLoaderPool(this, surrogateTarget);
            objectLoaderPool.InitializeProxyPool(_childProcessManager, clrExtensionManifest, _currentCulture);
            _proxyPools.Add(targetInfo, objectLoaderPool);

            // done
            string message = string.Format(
                CultureInfo.InvariantCulture,
                "Initialized CLR Extension process pool for target CLR {0}, target platform {1}.",
                surrogateTarget.TargetClr.CLRVersionNumber,
                surrogateTarget.TargetPlatform);
            LogEvent(LogEventTypeEnum.info, message);
        }

        /// <summary>
        /// Tries three tiers for one CLR version: an exact platform match; then an X64 pool, for
        /// AnyCpu assemblies on a 64-bit OS; then an X86 pool, for AnyCpu. Example: an AnyCpu
        /// assembly on a 64-bit OS with only an X86 pool registered misses the first two tiers and
        /// gets the X86 pool. X86 or X64 assemblies accept only an exact match.
        /// </summary>
        ObjectLoaderPool FindProxy(Version clrVersion, deployment.TargetPlatform supportedTargetPlatform)
        {
            // try to find exact match first
            KeyValuePair<TargetInfo, ObjectLoaderPool> proxyPool = _proxyPools.FirstOrDefault(it => ClrVersionCompare.CompareClrVersions(it.Key.ClrVersion, clrVersion) && it.Key.TargetPlatform == supportedTargetPlatform);
            // When nothing matches, FirstOrDefault on a KeyValuePair yields a default pair whose
            // Value is null, and this check detects that.
            if (proxyPool.Value != null)
            {
                return proxyPool.Value;
            }

            // is a 64bit os?
            if (supportedTargetPlatform == deployment.TargetPlatform.AnyCpu && EnvironmentHelper.Is64BitOs)
            {
                proxyPool = _proxyPools.FirstOrDefault(it => ClrVersionCompare.CompareClrVersions(it.Key.ClrVersion, clrVersion) && it.Key.TargetPlatform == deployment.TargetPlatform.X64);
                if (proxyPool.Value != null)
                {
                    return proxyPool.Value;
                }
            }

            // is AnyCpu, then accept X86
            if (supportedTargetPlatform == deployment.TargetPlatform.AnyCpu)
            {
                proxyPool = _proxyPools.FirstOrDefault(it => ClrVersionCompare.CompareClrVersions(it.Key.ClrVersion, clrVersion) && it.Key.TargetPlatform == deployment.TargetPlatform.X86);
                if (proxyPool.Value != null)
                {
                    return proxyPool.Value;
                }
            }

            // no match
            return null;
        }

        #endregion

        #endregion
    }
}
