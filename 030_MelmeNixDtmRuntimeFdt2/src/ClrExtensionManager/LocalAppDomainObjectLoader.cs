/*
 * Loads DTMs in process, like its base class, but creates, hosts and closes DTM UI functions
 * through an AppDomainExtensionManager so that they are isolated in separate AppDomains. DTM, info
 * builder and static function proxies are still loaded by the inherited methods through the base
 * interaction manager.
 */
using AppDomainExtension;
using Fdt.ClrExtension;
using Fdt.Dtm.Ui;
using Fdt.InteractionManagement;
using MelmeNix.DtmRuntime.Fdt2.InteractionManagers;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    internal sealed class LocalAppDomainObjectLoader : LocalObjectLoader
    {
        private AppDomainExtensionManager _appDomainExtensionManager;

        public LocalAppDomainObjectLoader(IInteractionManager dtmInteractionManager, AppDomainExtension.Configuration.AppDomainExtensionConfiguration appDomainConfiguration)
            : base(dtmInteractionManager)
        {
            // The extension manager gets its own freshly loaded interaction manager configuration,
            // separate from the interaction manager the base class holds.
            var interactionManagerConfiguration = InteractionManagerConfigLoader.LoadConfiguration();
            _appDomainExtensionManager = new AppDomainExtensionManager(appDomainConfiguration, interactionManagerConfiguration);
        }

        public override IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            return _appDomainExtensionManager.CreateDtmUiFunctionProxy(dtmLoadingInfo);
        }

        public override object CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            return _appDomainExtensionManager.CreateDtmUiFunctionControl(dtmUiFunction);
        }

        /// <summary>
        /// Unlike the base class, whose close is a no-op, closing here goes to the AppDomain
        /// manager that created the control.
        /// </summary>
        public override void CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            _appDomainExtensionManager.CloseDtmUiFunctionControl(dtmUiFunction);
        }

        public override void Dispose()
        {
            // The null guard keeps a repeated Dispose from disposing the extension manager twice;
            // the base class then disposes the interaction manager.
            if (_appDomainExtensionManager != null)
            {
                _appDomainExtensionManager.Dispose();
                _appDomainExtensionManager = null;
            }
            base.Dispose();
        }
    }
}
