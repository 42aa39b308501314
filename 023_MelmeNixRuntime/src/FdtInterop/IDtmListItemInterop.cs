/*
 * Creates an interop DTM container holder for the given channel protocol ids.
 */
using MelmeNix.Runtime.FdtInterop;
using System;
using System.Collections.Generic;

namespace MelmeNix.Runtime.FdtInterop
{
    internal interface IDtmListItemInterop
    {
        DtmContainerHolder CreateInteropDtm(IEnumerable<Guid> channelProtocolIds);
    }
}
