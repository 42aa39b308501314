using AutoMapper;
using Fdt;
using FdtDtm = Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    /// <summary>
    /// Provides the mapping definitions for objects used in the <see cref="FdtDtm.IDtm"/> cwtc interface.
    /// </summary>
    public class DtmMapperProfile : Profile
    {
    }
}
