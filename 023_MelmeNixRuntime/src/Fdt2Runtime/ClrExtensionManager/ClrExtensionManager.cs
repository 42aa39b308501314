/*
 * Chooses, for each requested DTM object, which object loader creates its proxy, and keeps track
 * of the loader behind each UI function. Initialize must run first: it builds the proxy manager
 * for the configured threading model and hands it only the manifests that fit this process's
 * bitness, the OS and the local CLR version. Every create call then asks the proxy manager for a
 * loader and logs a trace of that choice. UI functions are stored against their loader so that
 * creating and closing their controls reach the same loader, under one lock.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;
using AppDomainExtension.Configuration;
using Fdt.ClrExtension;
using Fdt.ClrExtension.Exceptions;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Extensions;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    /// <summary>
    /// Passes itself as the BaseAspects of the proxy manager it creates, and serves as the
    /// IObjectLoader front for all DTM object creation.
    /// </summary>
    internal class ClrExtensionManager : BaseAspects, IClrExtensionManager, IObjectLoader, IDisposable
    {
        /// <summary>
        /// Read once in the constructor; it selects the proxy manager type and appears in every
        /// loader-selection trace.
        /// </summary>
        private readonly DTMThreadingModelEnum _dtmThreadingModel;
        /// <summary>
        /// Holds only major and minor, so Build and Revision are -1 and act as wildcards in
        /// ClrVersionCompare.
        /// </summary>
        private readonly Version _localClrVersion;
        /// <summary>
        /// Maps each UI function proxy to the loader that created it; entries are added on creation
        /// and removed on close.
        /// </summary>
        private readonly Dictionary<IDtmUiFunction, IObjectLoader> _loadedUiFunctions;
        private readonly object _uiFunctionsLock;

        private IProxyManager _proxyManager;
        /// <summary>
        /// Captured from the constructing thread's UI culture and replaced by ChangeCulture; the
        /// value current when Initialize runs is given to the proxy manager.
        /// </summary>
        private CultureInfo _currentCulture;

        public ClrExtensionManager(BaseAspects baseAspects)
            : base(baseAspects)
        {
            _currentCulture = Thread.CurrentThread.CurrentUICulture;
            _dtmThreadingModel = Settings.GetFdt2ThreadingModel(DTMThreadingModelEnum.sharedThread);
            // For example, runtime 4.0.30319.42000 becomes 4.0 here.
            _localClrVersion = new Version(Environment.Version.Major, Environment.Version.Minor);

            _loadedUiFunctions = new Dictionary<IDtmUiFunction, IObjectLoader>();
            _uiFunctionsLock = new object();
        }

        public void Dispose()
        {
            // Needs Initialize to have run, since _proxyManager is only assigned there.
            _proxyManager.Dispose();
        }

        IDtm IObjectLoader.CreateDtmProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            var loader = GetObjectLoader(objectLoadingInfo, false, false);
            return loader.CreateDtmProxy(objectLoadingInfo);
        }

        IDtmInfoBuilder IObjectLoader.CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            // The info builder is requested as temporary (the trace calls this a catalog update),
            // unlike the other proxy kinds.
            var loader = GetObjectLoader(objectLoadingInfo, true, false);
            return loader.CreateDtmInfoBuilderProxy(objectLoadingInfo);
        }

        IDtmUiFunction IObjectLoader.CreateDtmUiFunctionProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            var loader = GetObjectLoader(objectLoadingInfo, false, true);
            var uiFunction = loader.CreateDtmUiFunctionProxy(objectLoadingInfo);

            lock (_uiFunctionsLock)
            {
                // Dictionary.Add throws ArgumentException if the same UI function proxy is
                // registered twice.
                _loadedUiFunctions.Add(uiFunction, loader);
            }

            return uiFunction;
        }

        IStaticFunction IObjectLoader.CreateStaticFunctionProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            var loader = GetObjectLoader(objectLoadingInfo, false, false);
            return loader.CreateStaticFunctionProxy(objectLoadingInfo);
        }

        object IObjectLoader.CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            IObjectLoader loader;
            lock (_uiFunctionsLock)
            {
                // The UI function must have come from CreateDtmUiFunctionProxy and not been closed
                // yet, or the indexer throws KeyNotFoundException.
                loader = _loadedUiFunctions[dtmUiFunction];
            }
            return loader.CreateDtmUiFunctionControl(dtmUiFunction);
        }

        void IObjectLoader.CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            IObjectLoader loader;
            lock (_uiFunctionsLock)
            {
                loader = _loadedUiFunctions[dtmUiFunction];
                // The entry is removed under the lock, while the loader's close call runs outside
                // it.
                _loadedUiFunctions.Remove(dtmUiFunction);
            }
            loader.CloseDtmUiFunctionControl(dtmUiFunction);
        }

        void IObjectLoader.ChangeCulture(CultureInfo culture)
        {
            _currentCulture = culture;
            // The stored culture is updated before forwarding, so it is kept even if the forwarded
            // call fails.
            _proxyManager.ChangeCulture(culture);
        }

        public void Initialize(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
            // Must run before any other member touches _proxyManager.
            _proxyManager = ProxyManagerFactory.CreateProxyManager(this, _currentCulture, _localClrVersion, _dtmThreadingModel);
            InitializeProxies(childProcessManager, clrExtensionManifests);
        }

        private void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
            var message = string.Format(
                CultureInfo.InvariantCulture,
                CommChannelContainerResources.ClrErxtensionManagerCreateObjectLoadersBegin,
                EnvironmentHelper.Is64BitProcess,
                EnvironmentHelper.Is64BitOs,
                _localClrVersion);
            LogEvent(LogEventTypeEnum.fdtInfo, message);

            // Where is lazy, so IsValidManifest runs, and may log, each time the proxy manager
            // enumerates this sequence.
            var validClrExtensionManifests = clrExtensionManifests.Where(IsValidManifest);
            _proxyManager.InitializeProxies(childProcessManager, validClrExtensionManifests);
        }

        /// <summary>
        /// Rejects manifests marked notSupported, x86 proxy assemblies inside a 64-bit process and
        /// x64 manifests on a 32-bit OS, then keeps the manifest only if some listed CLR version
        /// matches the local one.
        /// </summary>
        private bool IsValidManifest(ClrExtensionManifest clrExtensionManifest)
        {
            if (clrExtensionManifest.TargetPlatformSupport == TargetPlatform.notSupported)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, CommChannelContainerResources.ClrErxtensionManagerCreateObjectLoadersIgnoring);
                return false;
            }
            if (EnvironmentHelper.Is64BitProcess && clrExtensionManifest.ProxyAssembly.SupportedTargetPlatform == TargetPlatform.x86)
            {
                return false;
            }
            if (!EnvironmentHelper.Is64BitOs && clrExtensionManifest.TargetPlatformSupport == TargetPlatform.x64)
            {
                return false;
            }

            // With local version 4.0, a manifest listing 2.0 and 4.0.30319 passes on the second
            // entry.
            return clrExtensionManifest.ProxyAssembly.SupportedCLRVersions.Any(runtimeVersion =>
                ClrVersionCompare.CompareClrVersions(_localClrVersion, runtimeVersion.CLRVersionNumber));
        }

        /// <summary>
        /// Builds a readable trace of the request, lets the proxy manager pick and append to that
        /// trace, and logs it in the finally block, so it is logged whether a loader is found or
        /// not.
        /// </summary>
        private IObjectLoader GetObjectLoader(DtmObjectLoadingInfo objectLoadingInfo, bool temporary, bool isUiObject)
        {
            StringBuilder builder = new StringBuilder();
            try
            {
                AssemblyInfo assemblyInfo = objectLoadingInfo.DtmObjectRef.AssemblyInfo;

                builder.AppendFormat("Selecting object loader for object in assembly {0}. ", assemblyInfo.Name);
                builder.Append("Clr versions: ");
                foreach (var targetCLR in assemblyInfo.SupportedCLRVersions)
                {
                    builder.Append(targetCLR.CLRVersionNumber + "; ");
                }
                builder.AppendFormat("Temporary (Catalog Update) ={0}; UI Object={1}; Target Platform={2}; FDT2 DTM Threading Model={3}", temporary, isUiObject, assemblyInfo.SupportedTargetPlatform, _dtmThreadingModel);
                builder.AppendLine();

                // The same builder is passed on so the proxy manager's selection details end up in
                // the single log entry.
                var loader = _proxyManager.GetObjectLoader(objectLoadingInfo, temporary, isUiObject, builder);
                if (loader != null)
                {
                    return loader;
                }

                // A null loader means no CLR extension matched; the exception message lists the
                // assembly's declared CLR versions.
                var errorMessage = GetAssemblyTraceInfo(assemblyInfo);
                throw new ClrExtensionException(errorMessage);
            }
            finally
            {
                builder.AppendLine();
                LogEvent(LogEventTypeEnum.info, builder.ToString());
            }
        }

        private static string GetAssemblyTraceInfo(AssemblyInfo assemblyInfo)
        {
            var builder = new StringBuilder();
            builder.AppendLine("Could not find a suitable CLR Extension for the specified assembly info.");

            builder.Append("Supported CLR version(s) according assembly info: ");
			
			foreach(var targetCLR in assemblyInfo.SupportedCLRVersions)
			{
				builder.Append(targetCLR.CLRVersionNumber);
				builder.Append("; ");
			}

            builder.AppendLine();

            builder.AppendLine("Check the 'SupportedCLRVersions' in the manifest file and / or validate whether the given CLR versions are supported by the used application and Frame Common Component.");
            return builder.ToString();
        }
    }
}
