/*
 * Keeps object loader pools keyed by surrogate target, a CLR version plus a target platform, and
 * picks one pool for each object to load. InitializeProxies builds one pool for each distinct CLR
 * version and platform that the extension manifests declare. GetObjectLoader finds a pool that
 * matches the object's assembly and asks it for a loader under a key made by the selector given to
 * the constructor. The static identifier helpers derive such keys from the object's system tag,
 * its type id or its paths. Culture changes and disposal are forwarded to every pool.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using Fdt.ClrExtension;
using Fdt.ClrExtension.Exceptions;
using Fdt.Deployment;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Internal;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal
{
    internal class PoolProxyManager : BaseAspectsFdt2, IProxyManager
    {
        private readonly Dictionary<TargetInfo, ObjectLoaderPool> mObjectLoaderPools;
        /// <summary>
        /// Turns a loading request into the pool's cache key, so it decides how many loaders a pool
        /// creates. The constructor rejects null.
        /// </summary>
        private readonly Func<DtmObjectLoadingInfo, string> mLookupKeySelector;
        private System.Globalization.CultureInfo mCurrentCulture;
        private IChildProcessManager mChildProcessManager;

        internal PoolProxyManager(IBaseAspects aspects, System.Globalization.CultureInfo cultureInfo, Func<DtmObjectLoadingInfo, string> lookupKeySelector)
            : base(aspects)
        {
            if (lookupKeySelector == null) 
                throw new ArgumentNullException("lookupKeySelector");

            mObjectLoaderPools = new Dictionary<TargetInfo, ObjectLoaderPool>();
            mCurrentCulture = cultureInfo;
        	mLookupKeySelector = lookupKeySelector;
        }

        public void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> extensions)
        {
            mChildProcessManager = childProcessManager;
            foreach (var extension in extensions)
            {
				// A failure for one extension is logged and skips the rest of that extension's CLR
				// versions. Pools already added for its earlier versions stay, and the next
				// extension is still processed.
				try
				{
					foreach (var targetClr in extension.TargetCLRVersions)
					{
						var surrogate = new SurrogateTarget(targetClr, extension.TargetPlatformSupport);
						AddExtensionProxyPool(extension, surrogate);
					}
				}
				catch (Exception ex)
				{
					var infoMessage = String.Format(System.Globalization.CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ClrErxtensionManagerCreateObjectLoadersFail, extension.ProxyAssembly.Name, ex.Message);
					LogEvent(LogEventTypeEnum.Debug, infoMessage);
					continue;
				}

                var message = String.Format(System.Globalization.CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ClrErxtensionManagerCreateObjectLoadersAdded, extension.ProxyAssembly.Name);
                LogEvent(LogEventTypeEnum.Debug, message);
            }
        }

        public IObjectLoader GetObjectLoader(DtmObjectLoadingInfo objectInfo, bool isDtmInfoBuilder, bool isUiFunctionLoader, StringBuilder traceLog)
        {
            ObjectLoaderPool objectLoaderPool = null;
            var assemblyInfo = objectInfo.DtmObjectRef.AssemblyInfo;
            // Supported CLR versions are tried in declared order, and the first one with a pool
            // wins. The lookup key selector runs only once a pool is found; otherwise null is
            // returned.
            foreach (var targetClr in assemblyInfo.SupportedCLRVersions)
            {
                objectLoaderPool = FindObjectLoaderPool(targetClr.CLRVersionNumber, assemblyInfo.SupportedTargetPlatform);
                if (objectLoaderPool != null)
                {
                    break;
                }
            }

            return objectLoaderPool == null ? null : objectLoaderPool.GetObjectLoader(mLookupKeySelector(objectInfo), traceLog);
        }

        public void ChangeCulture(System.Globalization.CultureInfo cultureInfo)
        {
            mCurrentCulture = cultureInfo;

            foreach (var pool in mObjectLoaderPools)
            {
                pool.Value.ChangeCulture(cultureInfo);
            }
        }

        #region IDisposable
        public void Dispose()
        {
            foreach (var contextInfo in mObjectLoaderPools.Values)
            {
                contextInfo.Dispose();
            }
            mObjectLoaderPools.Clear();
        }
        #endregion IDisposable

        internal static string GeDtmObjectIdentifier(DtmObjectLoadingInfo objectInfo)
        {
            return GetSystemIdentifier(objectInfo);
        }

        internal static string GetDtmTypeIdentifier(DtmObjectLoadingInfo objectInfo)
        {
            // Uses the type id in hyphenated "D" form, or DtmRootPath when the id is Guid.Empty.
            return objectInfo.DtmTypeId == Guid.Empty ? objectInfo.DtmRootPath : objectInfo.DtmTypeId.ToString("D");
        }

        private static string GetSystemIdentifier(DtmObjectLoadingInfo objectInfo)
        {
            var taskIdentifier = objectInfo.DtmSystemTag;
            // A non-empty system tag is returned in braced "B" form; otherwise the assembly path
            // decides.
            if (taskIdentifier == Guid.Empty)
            {
                return GetSystemIdentifierByPath(objectInfo);
            }

            return taskIdentifier.ToString("B");
        }

        /// <summary>
        /// Takes the assembly's directory, so C:\Dtms\Foo\Foo.dll gives C:\Dtms\Foo. A path ending
        /// in a separator has an empty file name and, like a null or empty path, falls through to
        /// DtmRootPath. A path that is invalid or too long is returned as written.
        /// </summary>
        private static string GetSystemIdentifierByPath(DtmObjectLoadingInfo objectInfo)
        {
            var path = objectInfo.DtmObjectRef.AssemblyInfo.Path;
            if (path != null)
            {
                var originalPath = path.OriginalString;
                if (!String.IsNullOrEmpty(originalPath))
                {
                    try
                    {
                        if (!String.IsNullOrEmpty(System.IO.Path.GetFileName(originalPath)))
                        {
                            return System.IO.Path.GetDirectoryName(originalPath);
                        }
                    }
                    catch (ArgumentException)
                    {
                        return originalPath;
                    }
                    catch (System.IO.PathTooLongException)
                    {
                        return originalPath;
                    }
                }
            }

            return objectInfo.DtmRootPath;
        }

        private void AddExtensionProxyPool(ClrExtensionManifest extension, SurrogateTarget surrogate)
        {
            var targetInfo = new TargetInfo(surrogate, false);
            // The first extension to declare a given CLR version and platform owns that pool.
            // Later extensions with the same target add no pool.
            if (!mObjectLoaderPools.ContainsKey(targetInfo))
            {
                var extensionContext = new ObjectLoaderPool(this, surrogate);
                extensionContext.InitializeProxyPool(mChildProcessManager, extension, mCurrentCulture);
                mObjectLoaderPools.Add(targetInfo, extensionContext);

                var message = String.Format(System.Globalization.CultureInfo.InvariantCulture, "New PoolProxyManager added. Required ClrVersion: {0} TargetPlatform: {1}", surrogate.TargetClr.CLRVersionNumber, surrogate.TargetPlatform);
                LogEvent(LogEventTypeEnum.Trace, message);
            }
        }

        private ObjectLoaderPool FindObjectLoaderPool(Version targetVersion, TargetPlatform targetPlatform)
        {
            // FirstOrDefault on the dictionary returns a default pair with a null Value when
            // nothing matches, and that is what the null checks test.
            var info = mObjectLoaderPools.FirstOrDefault(kvp => ClrVersionCompare.CompareClrVersions(kvp.Key.ClrVersion, targetVersion) && kvp.Key.TargetPlatform == targetPlatform);
            if (info.Value != null)
            {
                return info.Value;
            }

            // ARM assemblies fall back to an x64 pool on a 64-bit operating system, then to an x86
            // pool on any operating system. Other platforms get no fallback.
            if (targetPlatform == TargetPlatform.ARM && EnvironmentHelper.Is64BitOs)
            {
                info = mObjectLoaderPools.FirstOrDefault(kvp => ClrVersionCompare.CompareClrVersions(kvp.Key.ClrVersion, targetVersion) && kvp.Key.TargetPlatform == TargetPlatform.x64);
                if (info.Value != null)
                {
                    return info.Value;
                }
            }

            if (targetPlatform == TargetPlatform.ARM)
            {
                info = mObjectLoaderPools.FirstOrDefault(kvp => ClrVersionCompare.CompareClrVersions(kvp.Key.ClrVersion, targetVersion) && kvp.Key.TargetPlatform == TargetPlatform.x86);
                if (info.Value != null)
                {
                    return info.Value;
                }
            }

            return null;
        }
    }
}
