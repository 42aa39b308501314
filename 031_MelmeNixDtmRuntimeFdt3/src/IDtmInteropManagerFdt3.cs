using System;
using Fdt.Dtm;
using Fdt.Frame;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Hands DTMs, communication channels and type infos of any FDT version to FDT 3 DTMs in their FDT 3 form.
    /// </summary>
    public interface IDtmInteropManagerFdt3
    {
        IDtmProxy GetFdt3Dtm(IDtmContainer dtmContainer, Guid ownerDtmSystemTag);

        ICommunicationChannelProxy GetFdt3Channel(ICommChannelContainer channelContainer, Guid ownerDtmSystemTag);

        TypeInfo GetFdt3TypeInfo(Guid dtmSystemTag);
    }
}
