using System;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Adapts the DTM containers, communication channels and type infos of one FDT version to their FDT 3 form.
    /// </summary>
    public interface IDtmInteropFactoryFdt3 : IDtmInteropFactory
    {
        IDtmProxy Adapt(IDtmContainer source, Guid ownerDtmSystemTag);

        ICommunicationChannelProxy Adapt(ICommChannelContainer source, Guid ownerDtmSystemTag);

        TypeInfo GetTypeInfo(ITypeInfoProvider source);
    }
}
