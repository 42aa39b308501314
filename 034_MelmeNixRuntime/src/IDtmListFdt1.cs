/*
 * Enumerable DTM list that adds DTMs from FDT1 type info and instance bytes, with or without an
 * explicit DTM id.
 */
using System.Collections.Generic;

namespace MelmeNix.Runtime
{
    public interface IDtmListFdt1 : IEnumerable<IDTMListItem>, IDTMList
    {
        IDTMListItem AddDtmWithData(ITypeInfoProviderFdt1 dtmDeviceTypeInfo, byte[] instanceData);
        IDTMListItem AddDtmWithData(ITypeInfoProviderFdt1 dtmDeviceTypeInfo, string dtmId, byte[] instanceData);
    }
}
