/*
 * Bridges FDT1.2x and FDT2 DTMs. It wraps a container of one generation as a proxy of the other,
 * builds communication objects for either side from a communication channel container, hands out
 * schema transformers per protocol id, and answers protocol support and lookup questions.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using Fdt;
    using Fdt.Dtm;
    using Fdt.Frame;
    using Fdt.Communication;
    using Fdt.Transformers;
    using Ralronex.Fdt100;
    using MelmeNix.Runtime.Data;
    using MelmeNix.Runtime.Fdt1Runtime.Project;
    using MelmeNix.Runtime.Fdt2Runtime.Project;
    using MelmeNix.Runtime.FdtInterop;
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// This interface provides methods to create both Fdt1.2x and Fdt2.x proxy objects
    /// </summary>
    internal interface IFdtInteropManager
    {
        IDtm CreateFdt12xDtm(Fdt2DtmContainer dtmContainer, IEnumerable<Guid> channelProtocolIds);
        IDtmProxy CreateFdt2FrameProxy(Fdt1DtmContainer fdt12XDtmContainer, IEnumerable<Guid> channelProtocolIds);
        /// <summary>
        /// The FDT1 variant also needs the child's system tag and active protocols; the FDT2
        /// variant takes only the container.
        /// </summary>
        IFdtCommunication CreateFdt1Communication(CommChannelContainer commChannelContainer, string childSystemTag, IEnumerable<BusCategory> activeProtocols);
        ICommunication CreateFdt2Communication(CommChannelContainer commChannelContainer);
        DtmParameterSchemaTransformer GetDtmParameterSchemaTransformer(Guid protocolId);
        DtmTypeTransformer GetTypeTransformer();
        FdtChannelParameterSchemaTransformer GetFdtChannelParameterSchemaTransformer(Guid protocolId);
        FdtCommunicationSchemaTransformer GetFdtCommunicationSchemaTransformer(Guid protocolId);
        FdtScanSchemaTransformer2 GetFdtScanSchemaTransformer2(Guid protocolId);
        Boolean IsProtocolSupported(Guid guid);
        Boolean IsSameTransformer(Guid protocolA, Guid protocolB);
        /// <summary>
        /// System tags are strings here, not the Guid tags used elsewhere.
        /// </summary>
        Guid GetProtocol(string systemTag, string callerSystemTag);
    }
}
