/*
 * Creates DTM, info-builder, UI-function and static-function proxies by handing each request to an
 * object loader that a proxy manager picks for the object's assembly. Initialize builds that proxy
 * manager from the running CLR's major.minor version, the UI culture and the configured threading
 * model. It then filters the extension manifests down to those this process can load and passes
 * them on. UI function proxies remember their loader, so that creating and closing their control
 * reaches the same loader. Initialize must run before any other member, Dispose included, because
 * the proxy manager only exists after it.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt.ClrExtension;
using Fdt.ClrExtension.Exceptions;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Internal;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.IoC;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    internal class ClrExtensionManager : BaseAspectsFdt2, IClrExtensionManager
    {
        private readonly DTMThreadingModelEnum mThreadingModel;
        private readonly Version mClrVersion;
        /// <summary>
        /// Maps each UI function proxy to the loader that created it. Entries are added in
        /// CreateDtmUiFunctionProxy and removed only in CloseDtmUiFunctionControl. Every access
        /// happens under mUiFunctionLoadersLock.
        /// </summary>
        private readonly Dictionary<IDtmUiFunction, IObjectLoader> mUiFunctionLoaders;
        private readonly Object mUiFunctionLoadersLock;

        private IProxyManager mProxyManager;
        private CultureInfo mCurrentCulture;

        public ClrExtensionManager(IBaseAspects aspects) : base(aspects)
        {
            mCurrentCulture = Thread.CurrentThread.CurrentUICulture; // Need to initialize this before surrounding code to make sure it is not overwritten.
            // Concurrent is the default handed to the settings lookup. The result goes unchanged
            // to the proxy manager in Initialize.
            mThreadingModel = Settings.GetFdt2ThreadingModel(DTMThreadingModelEnum.Concurrent);
            // Only major and minor are kept, so Build and Revision are -1, which ClrVersionCompare
            // treats as wildcards. On runtime 4.0.30319 this gives 4.0, which matches a supported
            // 4.0.30319 but not 2.0.50727.
            mClrVersion = new Version(Environment.Version.Major, Environment.Version.Minor);
            mUiFunctionLoaders = new Dictionary<IDtmUiFunction, IObjectLoader>();
            mUiFunctionLoadersLock = new Object();
        }

        #region IDisposable
        public void Dispose()
        {
            // mProxyManager is only assigned in Initialize, so Initialize must have run first.
            mProxyManager.Dispose();
        }
        #endregion IDisposable

        #region IObjectLoader
        IDtm IObjectLoader.CreateDtmProxy(DtmObjectLoadingInfo objectInfo)
        {
            // Each Create method passes flags that describe the kind of object and then delegates
            // to the resolved loader. A missing loader surfaces as ClrExtensionException from
            // ResolveObjectLoader.
            var loader = ResolveObjectLoader(objectInfo, false, false);
            var dtm = loader.CreateDtmProxy(objectInfo);
            return dtm;
        }

        IDtmInfoBuilder IObjectLoader.CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo objectInfo)
        {
            var loader = ResolveObjectLoader(objectInfo, true, false);
            var infoBuilder = loader.CreateDtmInfoBuilderProxy(objectInfo);
            return infoBuilder;
        }

        IDtmUiFunction IObjectLoader.CreateDtmUiFunctionProxy(DtmObjectLoadingInfo objectInfo)
        {
            var loader = ResolveObjectLoader(objectInfo, false, true);
            var function = loader.CreateDtmUiFunctionProxy(objectInfo);
            // The loader is recorded so that CreateDtmUiFunctionControl and
            // CloseDtmUiFunctionControl reach the same loader later. Dictionary.Add throws
            // ArgumentException if the same function object is registered twice.
            lock (mUiFunctionLoadersLock)
            {
                mUiFunctionLoaders.Add(function, loader);
            }
            return function;
        }

        IStaticFunction IObjectLoader.CreateStaticFunctionProxy(DtmObjectLoadingInfo objectInfo)
        {
            var loader = ResolveObjectLoader(objectInfo, false, false);
            var function = loader.CreateStaticFunctionProxy(objectInfo);
            return function;
        }

        IStaticFunction2 IObjectLoader.CreateStaticFunction2Proxy(DtmObjectLoadingInfo objectInfo)
        {
            var loader = ResolveObjectLoader(objectInfo, false, false);
            var function = loader.CreateStaticFunction2Proxy(objectInfo);
            return function;
        }

        object IObjectLoader.CreateDtmUiFunctionControl(IDtmUiFunction uiFunction)
        {
            IObjectLoader loader;
            lock (mUiFunctionLoadersLock)
            {
                // The indexer throws KeyNotFoundException for a function that was not created
                // through CreateDtmUiFunctionProxy or was already closed.
                loader = mUiFunctionLoaders[uiFunction];
            }

            var control = loader.CreateDtmUiFunctionControl(uiFunction);
            return control;
        }

        void IObjectLoader.CloseDtmUiFunctionControl(IDtmUiFunction uiFunction)
        {
            IObjectLoader loader;
            lock (mUiFunctionLoadersLock)
            {
                loader = mUiFunctionLoaders[uiFunction];
                // The entry is removed under the lock before the loader closes the control. A
                // second close for the same function therefore throws KeyNotFoundException instead
                // of reaching the loader again.
                mUiFunctionLoaders.Remove(uiFunction);
            }

            loader.CloseDtmUiFunctionControl(uiFunction);
        }

        void IObjectLoader.ChangeCulture(CultureInfo cultureInfo)
        {
            mCurrentCulture = cultureInfo;
            mProxyManager.ChangeCulture(cultureInfo);
        }
        #endregion IObjectLoader

        public void Initialize(IEnumerable<ClrExtensionManifest> extensions)
        {
            // The proxy manager must exist before InitializeObjectLoaders hands it the filtered
            // manifests. It receives this instance as its aspects.
            mProxyManager = ProxyManagerFactory.CreateProxyManager(this, mCurrentCulture, mClrVersion, mThreadingModel);
            InitializeObjectLoaders(IocContainer.Resolve<IChildProcessManager>(true), extensions);
        }

        private void InitializeObjectLoaders(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> extensions)
        {
            var startLogMessage = String.Format(CultureInfo.InvariantCulture,
                DtmRuntimeFdt2Resources.ClrErxtensionManagerCreateObjectLoadersBegin,
                EnvironmentHelper.Is64BitProcess, EnvironmentHelper.Is64BitOs, mClrVersion);
            LogEvent(LogEventTypeEnum.Debug, startLogMessage);

            // Where is deferred, so this filter, including the ARM log entry, runs only when
            // InitializeProxies enumerates the sequence.
            var loadableExtensions = extensions.Where(extension =>
            {
                if (extension.TargetPlatformSupport == TargetPlatform.ARM) // Not expected as ARM is no longer supported, but including this check for robustness as native will not be supported correctly
                {
                    LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.ClrErxtensionManagerCreateObjectLoadersIgnoring);
                    return false;
                }

                // An extension whose proxy assembly targets only x86 cannot be loaded into a
                // 64-bit process.
                if (EnvironmentHelper.Is64BitProcess && extension.ProxyAssembly.SupportedTargetPlatform == TargetPlatform.x86)
                {
                    return false;
                }

                // x64 extensions are dropped on a 32-bit operating system.
                if (!EnvironmentHelper.Is64BitOs && extension.TargetPlatformSupport == TargetPlatform.x64)
                {
                    return false;
                }

                // The extension is kept only if one of its proxy assembly's supported CLR versions
                // has the running CLR's major.minor. Because mClrVersion has no build or revision,
                // any build number of that version matches.
                return extension.ProxyAssembly.SupportedCLRVersions.Any(clr => ClrVersionCompare.CompareClrVersions(mClrVersion, clr.CLRVersionNumber));
            });

            mProxyManager.InitializeProxies(childProcessManager, loadableExtensions);
        }

        private IObjectLoader ResolveObjectLoader(DtmObjectLoadingInfo objectInfo, bool isDtmInfoBuilder, bool isUiFunctionLoader)
        {
            // The proxy manager appends its own lookup details to this same builder. The finally
            // block logs the whole trace at Trace level on success and on failure alike, including
            // when the proxy manager throws.
            var logStringBuilder = new System.Text.StringBuilder();

            try
            {
                var assemblyInfo = objectInfo.DtmObjectRef.AssemblyInfo;
                logStringBuilder.AppendFormat("ClrExtensionManager.ResolveObjectLoader: for {0}", assemblyInfo.Name);
                logStringBuilder.Append(" Supporting clr ");
                foreach (var targetClr in assemblyInfo.SupportedCLRVersions)
                {
                    logStringBuilder.Append(targetClr.CLRVersionNumber + ",");
                }
                logStringBuilder.AppendFormat(". IsDtmInfoBuilder: {0} IsUiProvider: {1}. TargetPlatform: {2} Required ClrVersion: {3}.", isDtmInfoBuilder, isUiFunctionLoader, assemblyInfo.SupportedTargetPlatform, mThreadingModel);
                logStringBuilder.AppendLine();
                var objectLoader = mProxyManager.GetObjectLoader(objectInfo, isDtmInfoBuilder, isUiFunctionLoader, logStringBuilder);

                if (objectLoader != null)
                {
                    return objectLoader;
                }

                // A null loader means no pool matched any of the assembly's supported CLR versions
                // on its target platform.
                throw new ClrExtensionException(GetNoReasonableClrVersionFoundMessage(assemblyInfo));
            }
            finally
            {
                logStringBuilder.AppendLine();
                LogEvent(LogEventTypeEnum.Trace, logStringBuilder.ToString());
            }
        }

        /// <summary>
        /// Each supported CLR version is followed by a comma, so a single 4.0.30319 entry appears
        /// as "4.0.30319,".
        /// </summary>
        private static string GetNoReasonableClrVersionFoundMessage(AssemblyInfo assemblyInfo)
        {
            var stringBuilder = new System.Text.StringBuilder();
            stringBuilder.AppendLine("No reasonable CLR Version found. Please check your project configuration.");
            stringBuilder.Append("\tAssemblyName: ");
            foreach (var targetClr in assemblyInfo.SupportedCLRVersions)
            {
                stringBuilder.Append(targetClr.CLRVersionNumber);
                stringBuilder.Append(",");
            }
            stringBuilder.AppendLine();
            stringBuilder.AppendLine("Should the operation system be 64 bit based, did you compile your CLR assembly as 'Any CPU' or similiar?");
            return stringBuilder.ToString();
        }
    }
}
