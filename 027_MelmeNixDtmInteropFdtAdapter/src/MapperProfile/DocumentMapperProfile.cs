using AutoMapper;
using FdtFrameUiModel = Fdt.Frame.Ui.Document;
using FdtDocument = MelmeNix.DtmInterop.FdtAdapter.Document;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    internal class DocumentMapperProfile : Profile
    {
        public DocumentMapperProfile()
        {
            // Mapper.Initialize sets the global static mapper configuration and replaces any
            // earlier one, unlike CreateMap on this profile.
            Mapper.Initialize(cfg =>
            {
                cfg.CreateMap<FdtDocument, FdtFrameUiModel>();
            });
        }
    }
}
