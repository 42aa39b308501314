using System;
using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Hands DTMs and communication channels of any FDT version to FDT 1.2 DTMs in their FDT 1.2 (COM) form.
    /// </summary>
    public interface IDtmInteropManagerFdt1
    {
        IDtm GetFdt1Dtm(IDtmContainer dtmContainer, Guid ownerDtmSystemTag);

        IFdtCommunication GetFdt1Channel(ICommChannelContainer channelContainer, Guid ownerDtmSystemTag);
    }
}
