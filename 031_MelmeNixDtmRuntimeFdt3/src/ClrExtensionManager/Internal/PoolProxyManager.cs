/*
 * Proxy manager that keeps one ObjectLoaderPool per .NET Standard major and minor version. Inside
 * each pool, loaders are cached per DTM identifier, computed by the injected function.
 * InitializeProxies creates the pools from the manifests, and the first manifest seen for a
 * version wins. GetObjectLoader walks the DTM's supported versions in order and uses the first
 * pool that matches. Culture changes and disposal are forwarded to every pool. The static
 * identifier helpers derive a key from the system tag, the type id, the root path or the assembly
 * directory.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

using Fdt.ClrExtension;
using Fdt.Deployment;

using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal
{
    internal class PoolProxyManager : BaseAspectsFdt3, IProxyManager, IDisposable
    {
        /// <summary>
        /// Keys are always built with temporary set to false, so temporary and non-temporary
        /// requests share the same pool.
        /// </summary>
        private readonly Dictionary<TargetInfo, ObjectLoaderPool> _proxyPools;
        /// <summary>
        /// Decides which DTMs share a loader. GeDtmObjectIdentifier separates DTM instances, while
        /// GetDtmTypeIdentifier groups DTMs by type.
        /// </summary>
        private readonly Func<DtmObjectLoadingInfo, string> _getDtmObjectIdentifier;
        private CultureInfo _culture;
        private IChildProcessManager _childProcessManager;

        internal PoolProxyManager(IBaseAspects baseAspects, CultureInfo culture, Func<DtmObjectLoadingInfo, string> getDtmObjectIdentifier) : base(baseAspects)
        {
            if (getDtmObjectIdentifier == null)
            {
                throw new ArgumentNullException(nameof(getDtmObjectIdentifier));
            }

            _proxyPools = new Dictionary<TargetInfo, ObjectLoaderPool>();
            _culture = culture;
            _getDtmObjectIdentifier = getDtmObjectIdentifier;
        }

        public void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
            // Stored before any pool is created, because CreateObjectLoader passes it to each new
            // pool.
            _childProcessManager = childProcessManager;

            foreach (var clrExtensionManifest in clrExtensionManifests)
            {
                // The try covers a whole manifest. If a later version fails, pools already added
                // for earlier versions stay, the failure is logged at Debug level, and no added
                // message is written.
                try
                {
                    foreach (var netStandardVersion in clrExtensionManifest.TargetNetStandardVersions)
                    {
                        var surrogateTarget = new SurrogateTarget(netStandardVersion);

                        CreateObjectLoader(clrExtensionManifest, surrogateTarget);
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
            ObjectLoaderPool proxyPool = null;

            // The DTM's own list order decides priority. If nothing matches, proxyPool stays null
            // and the method returns null.
            foreach (var assembly in loadingInfo.DtmObjectRef.AssemblyInfo.SupportedNetStandardVersions)
            {
                proxyPool = GetProxyPool(assembly.NetStandardVersion);

                if (proxyPool != null)
                {
                    break;
                }
            }

            // With the null-conditional call, the identifier function is not invoked when no pool
            // was found.
            return proxyPool?.GetObjectLoader(_getDtmObjectIdentifier(loadingInfo), dtmSurrogateCreationMessageBuilder);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            _culture = culture;

            foreach (var pool in _proxyPools)
            {
                pool.Value.ChangeCulture(culture);
            }
        }

        public void Dispose()
        {
            foreach (var pool in _proxyPools.Values)
            {
                pool.Dispose();
            }

            _proxyPools.Clear();
        }

        /// <summary>
        /// Returns the system tag in braces format, for example {xxxxxxxx-...}. An empty tag falls
        /// back to the assembly directory or the root path.
        /// </summary>
        internal static string GeDtmObjectIdentifier(DtmObjectLoadingInfo loadingInfo)
        {
            return GetDtmObjectIdentifierInternal(loadingInfo);
        }

        /// <summary>
        /// Priority is the root path first, then the type id in N format (32 hex digits without
        /// hyphens), then the assembly directory.
        /// </summary>
        internal static string GetDtmTypeIdentifier(DtmObjectLoadingInfo loadingInfo)
        {
            if (!string.IsNullOrEmpty(loadingInfo.DtmRootPath))
            {
                return loadingInfo.DtmRootPath;
            }

            return loadingInfo.DtmTypeId != Guid.Empty ? loadingInfo.DtmTypeId.ToString("N") : GetDtmTypeIdentifierInternal(loadingInfo);
        }

        private static string GetDtmObjectIdentifierInternal(DtmObjectLoadingInfo loadingInfo)
        {
            var systemTag = loadingInfo.DtmSystemTag;
            // Each distinct system tag gets its own loader. DTMs without a tag collapse to a
            // type-level key and therefore share a loader.
            return systemTag == Guid.Empty ? GetDtmTypeIdentifierInternal(loadingInfo) : systemTag.ToString("B");
        }

        /// <summary>
        /// For the path C:\Dtms\A\a.dll this returns C:\Dtms\A. A null or empty path, or one with
        /// no file name part such as C:\Dtms\, falls through to the root path, which may itself be
        /// null.
        /// </summary>
        private static string GetDtmTypeIdentifierInternal(DtmObjectLoadingInfo loadingInfo)
        {
            var assemblyPath = loadingInfo.DtmObjectRef.AssemblyInfo.Path;

            if (assemblyPath != null)
            {
                var path = assemblyPath.OriginalString;

                if (!string.IsNullOrEmpty(path))
                {
                    try
                    {
                        if (!string.IsNullOrEmpty(Path.GetFileName(path)))
                        {
                            return Path.GetDirectoryName(path);
                        }
                    }
                    catch (ArgumentException)
                    {
                        // A path the Path methods reject is used as is, so the identifier is still
                        // unique per assembly path.
                        return path;
                    }
                    catch (PathTooLongException)
                    {
                        return path;
                    }
                }
            }

            return loadingInfo.DtmRootPath;
        }

        private void CreateObjectLoader(ClrExtensionManifest clrExtensionManifest, SurrogateTarget surrogateTarget)
        {
            var targetInfo = new TargetInfo(surrogateTarget, temporary:false);

            // A version that already has a pool is skipped silently. Its proxy is not loaded and
            // nothing is logged.
            if (!_proxyPools.ContainsKey(targetInfo))
            {
                var pool = new ObjectLoaderPool(this, surrogateTarget);
                // If InitializeProxyPool throws, Add is never reached and the failed pool is not
                // stored.
                pool.InitializeProxyPool(_childProcessManager, clrExtensionManifest, _culture);
                _proxyPools.Add(targetInfo, pool);

                var message = $"[PoolProxyManager] Object loader pool created for Net Standard version {surrogateTarget.TargetNetStandard.NetStandardVersion}. ";

                LogEvent(LogEventTypeEnum.Info, message);
            }
        }

        private ObjectLoaderPool GetProxyPool(Version version)
        {
            // Matching uses major and minor only, so a 2.1 request does not match a 2.0 pool. When
            // nothing matches, FirstOrDefault yields a default pair whose Value is null.
            var loaderPool = _proxyPools.FirstOrDefault(pair=>NetStandardVersionCompare.CompareNetStandardVersions(pair.Key.NetStandardVersion, version));

            return loaderPool.Value != null ? loaderPool.Value : null;
        }
    }
}
