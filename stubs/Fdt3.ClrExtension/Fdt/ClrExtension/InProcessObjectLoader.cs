// Stand-in for the FDT 3 CLR extension: the object loader of a surrogate, here creating the DTM objects in this
// process through the interaction manager.
using System;
using System.Globalization;
using System.Threading;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement;

namespace Fdt.ClrExtension
{
    public class InProcessObjectLoader : IObjectLoader, IDisposable
    {
        private readonly IInteractionManager _interactionManager;

        public InProcessObjectLoader(IInteractionManager interactionManager)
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
            Thread.CurrentThread.CurrentUICulture = culture;
        }

        public void Dispose()
        {
            (_interactionManager as IDisposable)?.Dispose();
        }
    }
}
