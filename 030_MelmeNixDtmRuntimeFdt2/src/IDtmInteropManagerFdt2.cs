using System;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.DtmRuntime;

namespace MelmeNix.DtmInterop
{
    /// <summary>
    /// Hands DTMs, communication channels and type infos of any FDT version to FDT 2 DTMs in their FDT 2 form.
    /// </summary>
    public interface IDtmInteropManagerFdt2
    {
        IDtmProxy GetFdt2Dtm(IDtmContainer dtmContainer, Guid ownerDtmSystemTag);

        ICommunicationChannelProxy GetFdt2Channel(ICommChannelContainer channelContainer, Guid ownerDtmSystemTag);

        TypeInfo GetFdt2TypeInfo(Guid dtmSystemTag);
    }
}
