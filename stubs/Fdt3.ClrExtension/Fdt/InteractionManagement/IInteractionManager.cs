// Stand-in for the FDT 3 interaction manager: creates the objects of a DTM in the calling process and forwards the
// calls to them.
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;

namespace Fdt.InteractionManagement
{
    public interface IInteractionManager
    {
        void Initialize(bool hasGui);

        IDtm3 LoadDtm(DtmObjectLoadingInfo loadingInfo);

        IDtmInfoBuilder2 LoadDtmInfoBuilder(DtmObjectLoadingInfo loadingInfo);

        IStaticFunction2 LoadStaticFunction(DtmObjectLoadingInfo loadingInfo);
    }
}
