/*
 * Chooses which object loader loads each DTM: an in-process loader or a loader in a surrogate
 * process picked by CLR version, platform and whether the load is temporary. InitializeProxies
 * must run first, because it fills the surrogate table from the extension manifests; until it has
 * run, the surrogate search finds nothing. GetObjectLoader first tests whether the in-process
 * loader fits and otherwise searches that table. The current culture is pushed to every loader and
 * kept for loaders created later, and Dispose releases the local loader and every surrogate loader
 * together.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using AppDomainExtension.Configuration;
using Fdt.ClrExtension;
using Fdt.Common;
using Fdt.Deployment;
using Fdt.InteractionManagement;
using MelmeNix.DtmRuntime.Fdt2.InteractionManagers;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal
{
    internal class SharedProxyManager : BaseAspectsFdt2, IProxyManager
    {
        /// <summary>
        /// Only SingleThreadedApartment lets GetObjectLoader return the in-process loader; with
        /// Both every request goes to the surrogate search.
        /// </summary>
        private readonly DTMThreadingModelEnum _dtmThreadingModel;
        private readonly Version _dtmContainerClrVersion;

        /// <summary>
        /// Built once in the constructor and set to null by Dispose.
        /// </summary>
        private IObjectLoader _localObjectLoader;
        /// <summary>
        /// Holds at most one loader per distinct TargetInfo, so each CLR and platform pair of a
        /// manifest gives two entries: one normal and one temporary.
        /// </summary>
        private readonly Dictionary<TargetInfo, IObjectLoader> _surrogateProxies;
        /// <summary>
        /// The most recent culture; CreateObjectLoader applies it to every surrogate loader it
        /// adds, so loaders created after a culture change still get it.
        /// </summary>
        private CultureInfo _cultureInfo;

        internal SharedProxyManager(IBaseAspects baseAspects, CultureInfo surrogateCulture, Version dtmContainerClrVersion, DTMThreadingModelEnum dtmThreadingModel) : base(baseAspects)
        {
            _surrogateProxies = new Dictionary<TargetInfo, IObjectLoader>();
            _cultureInfo = surrogateCulture;
            // Runs before the threading model and container CLR version are assigned, which works
            // because CreateLocalObjectLoader reads neither field.
            _localObjectLoader = CreateLocalObjectLoader();
            _dtmThreadingModel = dtmThreadingModel;
            _dtmContainerClrVersion = dtmContainerClrVersion;
        }

        /// <summary>
        /// Walks every manifest and every target CLR it lists, creating a normal and a temporary
        /// loader for each CLR and platform pair; later manifests that repeat a pair reuse the
        /// loader that exists.
        /// </summary>
        public void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> allClrExtensions)
        {
            foreach (ClrExtensionManifest clrExtensionFdt2Context in allClrExtensions)
            {
                try
                {
                    foreach (var targetClr in clrExtensionFdt2Context.TargetCLRVersions)
                    {
                        var surrogateTarget = new SurrogateTarget(targetClr, clrExtensionFdt2Context.TargetPlatformSupport);
                        CreateObjectLoader(childProcessManager, clrExtensionFdt2Context.ProxyAssembly, clrExtensionFdt2Context.ProxyClassName, surrogateTarget, false);
                        CreateObjectLoader(childProcessManager, clrExtensionFdt2Context.ProxyAssembly, clrExtensionFdt2Context.ProxyClassName, surrogateTarget, true);
                    }
                }
                catch (Exception ex)
                {
                    // A failure skips only the rest of this manifest; loaders it already added
                    // stay in the table, and the other manifests are still processed.
                    var warning = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ClrErxtensionManagerCreateObjectLoadersFail, clrExtensionFdt2Context.ProxyAssembly.Name, ex.Message);
                    LogEvent(LogEventTypeEnum.Warning, warning);
                    continue;
                }


                // Logged only when every loader for the manifest was created, because the catch
                // block continues past this line.
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ClrErxtensionManagerCreateObjectLoadersAdded, clrExtensionFdt2Context.ProxyAssembly.Name);
                LogEvent(LogEventTypeEnum.Warning, message);
            }
        }

        /// <summary>
        /// Appends a readable account of the choice to loadingDetails, and returns null when
        /// neither the local loader nor any surrogate fits.
        /// </summary>
        public IObjectLoader GetObjectLoader(DtmObjectLoadingInfo dtmLoadingInfo, bool loadTemporary, bool loadInSeparateAppDomain, StringBuilder loadingDetails)
        {
            // Find supported clr versions for targeted dtm platform
            var dtmPlatformInfo = dtmLoadingInfo.DtmObjectRef.AssemblyInfo;
            // True when at least one CLR version declared by the DTM is compatible with the CLR
            // that hosts the container.
            var dtmSupportedClrVersions = dtmPlatformInfo.SupportedCLRVersions.Any(targetClr => ClrVersionCompare.CompareClrVersions(_dtmContainerClrVersion, targetClr.CLRVersionNumber));

            // Verify supported platforms
            var dtmSupportedPlatform = EnvironmentHelper.Is64BitProcess
                ? dtmPlatformInfo.SupportedTargetPlatform != TargetPlatform.x32Bit
                : dtmPlatformInfo.SupportedTargetPlatform != TargetPlatform.x64Bit;

            // Check if loader can be reused (Mono: the surrogate host process, a WPF application, cannot run there, so
            // temporary loads - the info builders of a catalog update - use the in-process loader as well)
            if ((_dtmThreadingModel == DTMThreadingModelEnum.SingleThreadedApartment) && (!loadTemporary || Type.GetType("Mono.Runtime") != null) && dtmSupportedClrVersions && dtmSupportedPlatform)
            {
                // Reached only for a SingleThreadedApartment model and a compatible CLR and
                // platform, and only for a non-temporary load unless running on Mono. In a 64-bit
                // process any platform other than x32Bit passes, and in a 32-bit process any
                // platform other than x64Bit passes; AutomaticPlatformSelection passes in both.
                loadingDetails.Append($"Surrogate process: No");
                return _localObjectLoader;
            }

            // Any other case, including every request under the Both model, is sent to the
            // surrogate search.
            return GetObjectLoader(dtmPlatformInfo, loadTemporary, loadingDetails);
        }

        /// <summary>
        /// The outer loop follows the order of the DTM's supported CLR list, so a match for an
        /// earlier CLR wins even when a later CLR would match its platform more exactly. For each
        /// CLR it tries an exact platform match first, then x64Bit on a 64-bit OS, then x32Bit.
        /// Both fallbacks apply only to AutomaticPlatformSelection. Example: an automatic DTM on a
        /// 64-bit OS with no automatic surrogate gets the x64Bit surrogate, and the x32Bit one only
        /// if no x64Bit surrogate exists.
        /// </summary>
        private IObjectLoader GetObjectLoader(AssemblyInfo dtmPlatformInfo, bool loadTemporary, StringBuilder loadingDetails)
        {
            foreach (TargetCLR targetClr in dtmPlatformInfo.SupportedCLRVersions)
            {
                var result = _surrogateProxies
                    .FirstOrDefault(loader =>
                    {
                        // Every search also requires the same temporary flag, so temporary and
                        // normal loads never share a surrogate loader.
                        bool compliesWithClrVersion = ClrVersionCompare.CompareClrVersions(loader.Key.ClrVersion, targetClr.CLRVersionNumber);
                        bool compliesWithPlatform = loader.Key.TargetPlatform == dtmPlatformInfo.SupportedTargetPlatform;
                        bool matchesTemporaryTarget = loader.Key.Temporary == loadTemporary;
                        return compliesWithClrVersion && compliesWithPlatform && matchesTemporaryTarget;
                    });

                // FirstOrDefault on a dictionary yields a default pair whose Value is null when
                // nothing matches, so a null Value means no match was found.
                if (result.Value != null)
                {
                    loadingDetails.AppendFormat($"\nSurrogate process: Yes (Match)\n\tSurrogate CLR: {result.Key.ClrVersion}\n\tSurrogate Platform: {result.Key.TargetPlatform}");
                    return result.Value;
                }

                // The x64Bit fallback is skipped on a 32-bit OS, which leaves an automatic DTM to
                // the x32Bit fallback below.
                if ((dtmPlatformInfo.SupportedTargetPlatform == TargetPlatform.AutomaticPlatformSelection) && EnvironmentHelper.Is64BitOs)
                {
                    result = _surrogateProxies
                        .FirstOrDefault(loader =>
                        {
                            bool compliesWithClrVersion = ClrVersionCompare.CompareClrVersions(loader.Key.ClrVersion, targetClr.CLRVersionNumber);
                            bool matchesTemporaryTarget = loader.Key.Temporary == loadTemporary;
                            return compliesWithClrVersion && loader.Key.TargetPlatform == TargetPlatform.x64Bit && matchesTemporaryTarget;
                        });

                    if (result.Value != null)
                    {
                        loadingDetails.AppendFormat($"\nSurrogate process: Yes (Match)\n\tSurrogate CLR: {result.Key.ClrVersion}\n\tSurrogate Platform: {result.Key.TargetPlatform}");
                        return result.Value;
                    }
                }

                if (dtmPlatformInfo.SupportedTargetPlatform == TargetPlatform.AutomaticPlatformSelection)
                {
                    result = _surrogateProxies
                        .FirstOrDefault(loader =>
                        {
                            bool compliesWithClrVersion = ClrVersionCompare.CompareClrVersions(loader.Key.ClrVersion, targetClr.CLRVersionNumber);
                            bool matchesTemporaryTarget = loader.Key.Temporary == loadTemporary;
                            return compliesWithClrVersion && loader.Key.TargetPlatform == TargetPlatform.x32Bit && matchesTemporaryTarget;
                        });

                    if (result.Value != null)
                    {
                        loadingDetails.AppendFormat($"\nSurrogate process: Yes (Match)\n\tSurrogate CLR: {result.Key.ClrVersion}\n\tSurrogate Platform: {result.Key.TargetPlatform}");
                        return result.Value;
                    }
                }
            }

            // No CLR in the list produced any match; the caller receives null.
            return null;
        }

        /// <summary>
        /// Checking the key first means a repeated CLR and platform pair does not build another
        /// proxy or surrogate.
        /// </summary>
        private void CreateObjectLoader(IChildProcessManager childProcessManager, AssemblyInfo surrogateUnit, string surrogateEntry, SurrogateTarget surrogateTarget, bool temporary)
        {
            var key = new TargetInfo(surrogateTarget, temporary);

            if (_surrogateProxies.ContainsKey(key))
            {
                return;
            }
            // Both configurations are serialized with DataContractHelper before going into the
            // SurrogateConfiguration that the proxy receives.
            var proxy = ProxyUtility.CreateClrExtensionProxy(this, surrogateUnit, surrogateEntry);
            var appDomainConfiguration = DataContractHelper.Serialize(InternalFactoryFdt2.GetAppDomainConfiguration(this));
            var interactionManagerConfiguration = DataContractHelper.Serialize(InteractionManagerConfigLoader.LoadConfiguration());

            var forceShutdown = this.Settings.GetForceShutdownFdt2SurrogateProcess(true);

            var thirdPartyCoordinator = new SurrogateConfiguration
            {
                AppDomainExtensionConfiguration = appDomainConfiguration,
                InteractionManagerConfiguration = interactionManagerConfiguration,
                ForceShutdown = forceShutdown,
                ChildProcessManager = (Fdt.ClrExtension.IChildProcessManager)childProcessManager
            };
            // If this call throws, nothing is added to the table, and the exception reaches
            // InitializeProxies, which logs it.
            var loader = proxy.GetObjectLoader(surrogateTarget, thirdPartyCoordinator);

            _surrogateProxies.Add(key, loader);
            // The loader is added before the culture is applied, so if ChangeCulture throws, the
            // loader is still stored and will be disposed with the others.
            loader.ChangeCulture(_cultureInfo);
        }

        /// <summary>
        /// Updates the stored culture first, so loaders created after this call also receive the
        /// new culture.
        /// </summary>
        public void ChangeCulture(CultureInfo cultureInfo)
        {
            _cultureInfo = cultureInfo;
            _localObjectLoader.ChangeCulture(cultureInfo);

            foreach (KeyValuePair<TargetInfo, IObjectLoader> surrogateObjLoaderEntry in _surrogateProxies)
            {
                surrogateObjLoaderEntry.Value.ChangeCulture(cultureInfo);
            }
        }

        /// <summary>
        /// Releases the local loader and then every surrogate loader, and empties the table.
        /// </summary>
        public void Dispose()
        {
            _localObjectLoader.Dispose();
            _localObjectLoader = null;

            foreach (var loader in _surrogateProxies.Values)
            {
                loader.Dispose();
            }
            _surrogateProxies.Clear();
        }

        /// <summary>
        /// Builds the in-process loader with its own interaction manager. An AppDomainCreationMode
        /// other than Off gives the AppDomain-isolating subclass; Off gives the plain loader.
        /// </summary>
        private IObjectLoader CreateLocalObjectLoader()
        {
            var appDomainConfiguration = InternalFactoryFdt2.GetAppDomainConfiguration(this);
            var dtmInteractionManagerFactory = new InteractionManagerFactory(this);
            var dtmInteractionManager = dtmInteractionManagerFactory.Create();
            var environment = IocContainer.Resolve<MelmeNix.Runtime.Callbacks.IEnvironment>(true);
            // Error message boxes are enabled only when the resolved environment has a GUI.
            var showMessageBoxOnError = environment.EnvironmentGui != null;
            dtmInteractionManager.Initialize(showMessageBoxOnError);

            // Any mode other than Off isolates components in separate AppDomains.
            if (appDomainConfiguration.AppDomainCreationMode != AppDomainCreationMode.Off)
            {
                return new LocalAppDomainObjectLoader(dtmInteractionManager, appDomainConfiguration);
            }

            return new LocalObjectLoader(dtmInteractionManager);
        }
    }
}
