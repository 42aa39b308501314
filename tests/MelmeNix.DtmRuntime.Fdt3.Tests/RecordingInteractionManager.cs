using System.Threading;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    /// <summary>
    /// A custom interaction manager as the settings name one (class and assembly): it counts its initializations by
    /// the runtime and loads the DTM objects through the default interaction manager.
    /// </summary>
    public sealed class RecordingInteractionManager : IInteractionManager
    {
        private static int initialized;

        private readonly InteractionManager inner = new InteractionManager(new InteractionManagerConfiguration());

        public static int Initialized => initialized;

        public void Initialize(bool hasGui)
        {
            Interlocked.Increment(ref initialized);
            inner.Initialize(hasGui);
        }

        public IDtm3 LoadDtm(DtmObjectLoadingInfo loadingInfo)
        {
            return inner.LoadDtm(loadingInfo);
        }

        public IDtmInfoBuilder2 LoadDtmInfoBuilder(DtmObjectLoadingInfo loadingInfo)
        {
            return inner.LoadDtmInfoBuilder(loadingInfo);
        }

        public IStaticFunction2 LoadStaticFunction(DtmObjectLoadingInfo loadingInfo)
        {
            return inner.LoadStaticFunction(loadingInfo);
        }
    }
}
