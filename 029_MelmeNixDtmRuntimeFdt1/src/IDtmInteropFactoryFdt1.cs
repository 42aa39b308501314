using System;
using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Adapts the DTM containers and communication channels of one FDT version to their FDT 1.2 (COM) form.
    /// </summary>
    public interface IDtmInteropFactoryFdt1 : IDtmInteropFactory
    {
        IDtm Adapt(IDtmContainer dtmContainer, Guid systemTag);

        IFdtCommunication Adapt(ICommChannelContainer commChannelContainer, Guid systemTag);
    }
}
