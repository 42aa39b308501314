/*
 * Loads DTM objects in process by handing each create call straight to an interaction manager,
 * with no surrogate process involved. A culture change sets the UI culture of the thread that
 * calls it. Dispose releases the interaction manager when it implements IDisposable.
 */
using System;
using System.Globalization;
using System.Threading;

using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager
{
    internal class LocalObjectLoader : IObjectLoader, IDisposable
    {
        private readonly IInteractionManager _interactionManager;

        public LocalObjectLoader(IInteractionManager interactionManager)
        {
            _interactionManager = interactionManager;
        }

        public IDtm3 CreateDtmProxy(DtmObjectLoadingInfo loadingInfo)
        {
            return _interactionManager.LoadDtm(loadingInfo);
        }

        public IDtmInfoBuilder2 CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo loadingInfo)
        {
            return _interactionManager.LoadDtmInfoBuilder(loadingInfo);
        }

        public IStaticFunction2 CreateStaticFunctionProxy(DtmObjectLoadingInfo loadingInfo)
        {
            return _interactionManager.LoadStaticFunction(loadingInfo);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            // Affects only the calling thread, so other threads keep their own UI culture.
            Thread.CurrentThread.CurrentUICulture = culture;
        }

        public virtual void Dispose()
        {
            // The is check already excludes null.
            if (_interactionManager != null && _interactionManager is IDisposable)
            {
                ((IDisposable)_interactionManager).Dispose();
            }
        }
    }
}
