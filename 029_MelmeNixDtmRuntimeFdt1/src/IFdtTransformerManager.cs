using System;
using System.Collections.Generic;
using Fdt.Dtm;
using Fdt.Transformers;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The protocol transformers (FDT 1.2 XML to FDT 2 data types and back) of the installed protocols, for the
    /// interop between FDT 1.2 and FDT 2 DTMs.
    /// </summary>
    public interface IFdtTransformerManager
    {
        /// <summary>The protocols a transformer is installed for.</summary>
        IReadOnlyCollection<BusProtocol> SupportedProtocols { get; }

        DtmParameterSchemaTransformer GetDtmParameterSchemaTransformer(Guid protocolId);

        FdtChannelParameterSchemaTransformer GetFdtChannelParameterSchemaTransformer(Guid protocolId);

        FdtCommunicationSchemaTransformer GetFdtCommunicationSchemaTransformer(Guid protocolId);

        /// <summary>True when both protocols are served by one transformer.</summary>
        bool IsSameTransformer(Guid protocolA, Guid protocolB);

        /// <summary>The FDT 2 type information of an FDT 1.2 device type (its DTM information XML).</summary>
        TypeInfo CreateDeviceTypeInfo(string deviceTypeInfoXml);
    }
}
