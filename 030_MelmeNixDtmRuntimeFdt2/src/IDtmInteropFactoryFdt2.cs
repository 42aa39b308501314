using System;
using MelmeNix.DtmRuntime.Fdt2.Frame;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Adapts the DTM containers, communication channels and type infos of one FDT version to their FDT 2 form.
    /// </summary>
    public interface IDtmInteropFactoryFdt2 : IDtmInteropFactory
    {
        Fdt.Frame.IDtmProxy Adapt(IEventDispatcherFdt2 fdt2EventDispatcher, IDtmContainer dtmContainer, Guid ownerDtmSystemTag);

        Fdt.Frame.ICommunicationChannelProxy Adapt(ICommChannelContainer commChannelContainer, Guid ownerDtmSystemTag);

        Fdt.Dtm.TypeInfo GetTypeInfo(IDtmContainer container);
    }
}
