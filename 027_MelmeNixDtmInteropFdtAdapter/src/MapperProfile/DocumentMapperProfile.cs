/*
 * Registers an AutoMapper map from the adapter's Document type to the frame UI Document model,
 * with members matched by AutoMapper's naming convention.
 */
using AutoMapper;
using FdtFrameUiModel = Fdt.Frame.Ui.Document;
using FdtDocument = MelmeNix.DtmInterop.FdtAdapter.Document;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    internal class DocumentMapperProfile : Profile
    {
        public DocumentMapperProfile()
        {
            CreateMap<FdtDocument, FdtFrameUiModel>();
        }
    }
}
