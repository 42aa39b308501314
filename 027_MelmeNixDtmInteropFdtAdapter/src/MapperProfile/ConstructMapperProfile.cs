/*
 * Registers an AutoMapper conversion that turns a data subset dictionary enumerator into a generic
 * key/value enumerator.
 */
using System.Collections.Generic;
using AutoMapper;
using Fdt.Frame.Storage;
using MelmeNix.DtmInterop.AdapterLib;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    internal class ConstructMapperProfile : Profile
    {
        public ConstructMapperProfile()
        {
            // The source enumerator is wrapped rather than copied, so mapping results stay tied to
            // the live source enumerator.
            CreateMap<IDataSubsetDictionaryEnumerator, IEnumerator<KeyValuePair<string, IDataSubset>>>().ConvertUsing(newExpression => new DataSubsetDictionaryEnumeratorAdapter(newExpression));
        }
    }
}
