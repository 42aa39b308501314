/*
 * Loads DTM UI functions and their controls through an AppDomainExtensionManager instead of the
 * local interaction manager, while the other object kinds still go through the base class. The
 * manager is built from the given app domain configuration and the interaction configuration
 * loaded by InteractionManagerConfigLoader, and Dispose releases it before disposing the base.
 */
using AppDomainExtension;
using AppDomainExtension.Configuration;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.InteractionManagement;
using MelmeNix.Runtime.Fdt2Runtime.InteractionManagers;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    internal sealed class LocalAppDomainObjectLoader : LocalObjectLoader
    {
        private AppDomainExtensionManager _appDomainLoader;

        public LocalAppDomainObjectLoader(IInteractionManager localInteractionManager, AppDomainExtensionConfiguration appDomainConfig)
            : base(localInteractionManager)
        {
            var loaderInteractionConfig = InteractionManagerConfigLoader.LoadConfiguration();
            _appDomainLoader = new AppDomainExtensionManager(appDomainConfig, loaderInteractionConfig);
        }

        public override Fdt.Dtm.Ui.IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return _appDomainLoader.CreateDtmUiFunctionProxy(objectLoadingInfo);
        }

        public override object CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            return _appDomainLoader.CreateDtmUiFunctionControl(dtmUiFunction);
        }

        public override void CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            _appDomainLoader.CloseDtmUiFunctionControl(dtmUiFunction);
        }

        public override void Dispose()
        {
            // The null check and reset let a repeated Dispose skip the app domain manager and go
            // straight to the base class.
            if (null != _appDomainLoader)
            {
                _appDomainLoader.Dispose();
                _appDomainLoader = null;
            }

            base.Dispose();
        }
    }
}
