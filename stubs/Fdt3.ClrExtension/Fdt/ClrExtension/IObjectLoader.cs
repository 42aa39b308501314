// Stand-in for the FDT 3 CLR extension: creates the objects of a DTM (the DTM, its info builder, its static functions).
using System.Globalization;
using Fdt.Dtm;
using Fdt.Dtm.Functions;

namespace Fdt.ClrExtension
{
    public interface IObjectLoader
    {
        IDtm3 CreateDtmProxy(DtmObjectLoadingInfo loadingInfo);

        IDtmInfoBuilder2 CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo loadingInfo);

        IStaticFunction2 CreateStaticFunctionProxy(DtmObjectLoadingInfo loadingInfo);

        void ChangeCulture(CultureInfo culture);
    }
}
