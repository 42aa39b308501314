/*
 * Chooses between one in-process object loader and a set of surrogate loaders for DTM object
 * loading. The constructor builds the local loader. For each distinct CLR version and platform in
 * the manifests, InitializeProxies creates two surrogate loaders, one for persistent and one for
 * temporary use, each through its own proxy instance. GetObjectLoader returns the local loader
 * when the threading model, temporary flag, CLR version and process bitness allow it; otherwise it
 * searches the surrogate loaders with platform fallback. Culture changes and disposal reach the
 * local loader and every surrogate loader.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using baseAspects;
using dataTransformers = Fdt.Interfaces.DataTransformers;
using Fdt.ClrExtension;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Resources;
using dependencyInjection = Fdt.InteractionManagement.DependencyInjection;
using deployment = Fdt.Deployment;
using exceptions = Fdt.Exceptions;
using exceptionsCommon = Fdt.Exceptions.Common;
using fdt2RuntimeInterop = MelmeNix.Runtime.FdtInterop;
using frame = Fdt.Frame;
using frameSupport = Fdt.Frame.Support;
using guiDtm = Fdt.GuiDtm;
using ioManagement = Fdt.InteractionManagement;
using Fdt.Interfaces.DataTransformers;
using Fdt.Interfaces.Common;
using AppDomainExtension.Configuration;
using Fdt.Interfaces.Marshalling.Frame.Shared;


namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal
{
    /// <summary>
    /// ClrExtensionManager, shared proxy version.
    /// </summary>
    internal class SharedProxyManager : BaseAspects, IProxyManager
    {
        #region Private Members

        /// <summary>
        /// Only the apartment model permits local loading in GetObjectLoader.
        /// </summary>
        readonly DTMThreadingModelEnum _dtmThreadingModel;
        /// <summary>
        /// The CLR version of the current process, compared with each DTM's supported versions to
        /// decide whether it may load locally.
        /// </summary>
        readonly Version _localClrVersion;
        IObjectLoader _localObjectLoader;
        /// <summary>
        /// The key includes the temporary flag, so one CLR version and platform can hold two
        /// separate loaders.
        /// </summary>
        readonly Dictionary<TargetInfo, IObjectLoader> _surrogateObjectLoaders;
        /// <summary>
        /// Applied to each surrogate loader right after it is created.
        /// </summary>
        CultureInfo _currentCulture;

        #endregion

        #region Constructors

        internal SharedProxyManager(BaseAspects baseAspects, CultureInfo currentCulture, Version localClrVersion, DTMThreadingModelEnum dtmThreadingModel)
            : base(baseAspects)
        {
            _surrogateObjectLoaders = new Dictionary<TargetInfo, IObjectLoader>();
            _currentCulture = currentCulture;
            // Created during construction, before the threading model and CLR version fields are
            // set. The local loader's creation does not read them.
            _localObjectLoader = CrateLocalObjectLoader();
            _dtmThreadingModel = dtmThreadingModel;
            _localClrVersion = localClrVersion;
        }

        #endregion

        #region IProxyManager members

        public void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
            foreach (ClrExtensionManifest clrExtensionManifest in clrExtensionManifests)
            {
                try
                {
                    // Create a surrogate specified in the capability descriptor.
                    foreach (deployment.TargetCLR supportedClrVersion in clrExtensionManifest.TargetCLRVersions)
                    {
                        SurrogateTarget surrogateTarget = new SurrogateTarget(supportedClrVersion, clrExtensionManifest.TargetPlatformSupport);
                        // Persistent and temporary loaders are created for every target. If the
                        // second one fails, the first stays registered while the rest of this
                        // manifest is skipped.
                        AddSurrogateObjectLoader(childProcessManager, clrExtensionManifest.ProxyAssembly, 
                            clrExtensionManifest.ProxyClassName, surrogateTarget, false);

                        AddSurrogateObjectLoader(childProcessManager, clrExtensionManifest.ProxyAssembly, 
                            clrExtensionManifest.ProxyClassName, surrogateTarget, true);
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

        public IObjectLoader GetObjectLoader(DtmObjectLoadingInfo objectLoadingInfo, bool temporary, bool isUiObject, System.Text.StringBuilder traceInfo)
        {
            deployment.AssemblyInfo assemblyInfo = objectLoadingInfo.DtmObjectRef.AssemblyInfo;

            // Local loading needs the current process's CLR version to match at least one of the
            // assembly's supported versions under ClrVersionCompare.
            Boolean supportsLocalClrVersion = assemblyInfo.SupportedCLRVersions.Any(version => ClrVersionCompare.CompareClrVersions(_localClrVersion, version.CLRVersionNumber));
            // A 64-bit process rejects only X86 assemblies and a 32-bit process rejects only X64
            // ones, so AnyCpu always passes. Example: an X86 assembly in a 64-bit process gives
            // false and goes to a surrogate.
            Boolean supportsLocalPlatform = EnvironmentHelper.Is64BitProcess ? assemblyInfo.SupportedTargetPlatform != deployment.TargetPlatform.X86 : assemblyInfo.SupportedTargetPlatform != deployment.TargetPlatform.X64;

            // allow local execution?
            if (_dtmThreadingModel == DTMThreadingModelEnum.apartment
                && !temporary
                && supportsLocalClrVersion
                && supportsLocalPlatform)
            {
                // traceInfo must be non-null here and on every path that finds a surrogate,
                // because it is appended to without a check.
                traceInfo.Append("Loading locally.");
                return _localObjectLoader;
            }

            // get surrogate object loader
            return GetObjectLoader(assemblyInfo, temporary, traceInfo);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            // store
            _currentCulture = culture;
            // Dispose sets the local loader to null, so this call must not run after disposal.
            _localObjectLoader.ChangeCulture(culture);

            // change
            foreach (KeyValuePair<TargetInfo, IObjectLoader> surrogateObjectLoader in _surrogateObjectLoaders)
            {
                surrogateObjectLoader.Value.ChangeCulture(culture);
            }
        }

        public void Dispose()
        {
            // local object loader
            _localObjectLoader.Dispose();
            _localObjectLoader = null;

            foreach (IObjectLoader surrogateObjectLoader in _surrogateObjectLoaders.Values)
            {
                surrogateObjectLoader.Dispose();
            }

            _surrogateObjectLoaders.Clear();
        }

        #endregion

        #region Private Methods

        #region Object Loader Creation/Selection

        /// <summary>
        /// The interaction manager is told whether the environment offers a GUI, which requires an
        /// IEnvironment registration in the container. With AppDomainCreationMode.NoAppDomain,
        /// LocalObjectLoader is used; any other mode gets LocalAppDomainObjectLoader with the
        /// configuration.
        /// </summary>
        IObjectLoader CrateLocalObjectLoader()
        {
            AppDomainExtensionConfiguration appDomainConfig = Settings.GetAppDomainConfiguration();

            InteractionManagers.InteractionManagerFactory interactionManagerFactory =
                new InteractionManagers.InteractionManagerFactory(this);
            ioManagement.IInteractionManager interactionManager = interactionManagerFactory.Create();

            // does the current environment has a user GUI
            IEnvironment environment = IocContainer.Resolve<IEnvironment>();
            interactionManager.Initialize(environment.EnvironmentGui != null);

            IObjectLoader localAppDomainObjectLoader = appDomainConfig.AppDomainCreationMode == AppDomainCreationMode.NoAppDomain
                                                           ? (IObjectLoader)new LocalObjectLoader(interactionManager)
                                                           : new LocalAppDomainObjectLoader(interactionManager, appDomainConfig);
            return localAppDomainObjectLoader;
        }

        /// <summary>
        /// Goes through each supported CLR version in declared order. It tries an exact platform
        /// match, then X64 for AnyCpu on a 64-bit OS, then X86 for AnyCpu, and each tier also
        /// requires the same temporary flag. Example: an AnyCpu temporary request on a 64-bit OS
        /// with only X86 surrogates ends at the X86 temporary loader. The first hit is returned and
        /// recorded in traceInfo.
        /// </summary>
        IObjectLoader GetObjectLoader(deployment.AssemblyInfo assemblyInfo, bool temporary, System.Text.StringBuilder traceInfo)
        {
            foreach (deployment.TargetCLR supportedClrVersion in assemblyInfo.SupportedCLRVersions)
            {
                Version clrVersion = supportedClrVersion.CLRVersionNumber;

                // try to find exactly matching object loader
                KeyValuePair<TargetInfo, IObjectLoader> objectLoader = _surrogateObjectLoaders.FirstOrDefault(it => ClrVersionCompare.CompareClrVersions(it.Key.ClrVersion, clrVersion) && it.Key.TargetPlatform == assemblyInfo.SupportedTargetPlatform && it.Key.Temporary == temporary);
                // A default KeyValuePair has a null Value, which marks no match.
                if (objectLoader.Value != null)
                {
                    traceInfo.AppendFormat("Using object loader for clrVersion={0} platformSupport={1}", objectLoader.Key.ClrVersion, objectLoader.Key.TargetPlatform);
                    return objectLoader.Value;
                }

                // is a 64bit os?
                if (assemblyInfo.SupportedTargetPlatform == deployment.TargetPlatform.AnyCpu && EnvironmentHelper.Is64BitOs)
                {
                    // maybe there's a 64bit surrogate
                    objectLoader = _surrogateObjectLoaders.FirstOrDefault(it => ClrVersionCompare.CompareClrVersions(it.Key.ClrVersion, clrVersion) && it.Key.TargetPlatform == deployment.TargetPlatform.X64 && it.Key.Temporary == temporary);
                    if (objectLoader.Value != null)
                    {
                        traceInfo.AppendFormat("Using object loader for clrVersion={0} platformSupport={1}", objectLoader.Key.ClrVersion, objectLoader.Key.TargetPlatform);
                        return objectLoader.Value;
                    }
                }

                // is AnyCpu, then try to find a X86 worker
                if (assemblyInfo.SupportedTargetPlatform == deployment.TargetPlatform.AnyCpu)
                {
                    objectLoader = _surrogateObjectLoaders.FirstOrDefault(it => ClrVersionCompare.CompareClrVersions(it.Key.ClrVersion, clrVersion) && it.Key.TargetPlatform == deployment.TargetPlatform.X86 && it.Key.Temporary == temporary);
                    if (objectLoader.Value != null)
                    {
                        traceInfo.AppendFormat("Using object loader for clrVersion={0} platformSupport={1}", objectLoader.Key.ClrVersion, objectLoader.Key.TargetPlatform);
                        return objectLoader.Value;
                    }
                }
            }

            // none
            return null;
        }

        #endregion

        #region Object Loader Management

        /// <summary>
        /// Each call creates its own proxy instance through ProxyUtility, so the persistent and
        /// temporary loaders for one target do not share a proxy. An existing key returns early,
        /// before any proxy is created.
        /// </summary>
        void AddSurrogateObjectLoader(IChildProcessManager childProcessManager, deployment.AssemblyInfo proxyAssembly, string proxyClassName, SurrogateTarget surrogateTarget, bool temporary)
        {
            TargetInfo targetInfo = new TargetInfo(surrogateTarget, temporary);

            // is proxy already matching?
            if (_surrogateObjectLoaders.ContainsKey(targetInfo))
            {
                return;
            }

            // create proxy
            IClrExtensionProxy clrExtensionProxy = ProxyUtility.CreateClrExtensionProxy(this, proxyAssembly, proxyClassName);

            string appDomainExtensionConfiguration = DataContractHelper.Serialize(Settings.GetAppDomainConfiguration());
            bool forceShutdown = Settings.GetForceShutdownFdt2SurrogateProcess(true);

            SurrogateConfiguration surrogateConfiguration = new SurrogateConfiguration();
            surrogateConfiguration.AppDomainExtensionConfiguration = appDomainExtensionConfiguration;
            surrogateConfiguration.InteractionManagerConfiguration = null;
            surrogateConfiguration.ForceShutdown = forceShutdown;
            surrogateConfiguration.ChildProcessManager = childProcessManager;

            // create and configure object loader
            IObjectLoader objectLoader = clrExtensionProxy.GetObjectLoader(surrogateTarget, surrogateConfiguration);
            // Registered before the culture change, so a failing culture call leaves the loader in
            // the map.
            _surrogateObjectLoaders.Add(targetInfo, objectLoader);

            // change culture as appropriate
            objectLoader.ChangeCulture(_currentCulture);
        }

        #endregion

        #endregion
    }
}
