/*
 * Names the profile and registers a data-type profile built for the FDT API URI on each map
 * configuration.
 */
using AutoMapper;
using Fdt;
using FdtDtmUi = Fdt.Dtm.Ui;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    internal class Fdt2TypeMapperProfile : Profile
    {
        public Fdt2TypeMapperProfile()
            : base("Fdt2TypeMapperProfile")
        {
            // The type profile is constructed once and reused for every map the ForAllMaps
            // callback receives.
            var typeProfile = DataTypeMapperProfileFactory.Construct(Constants.FdtApiUri);

            ForAllMaps((map, cfg) =>
            {
                typeProfile.Register(cfg);
            });
        }
    }
}
