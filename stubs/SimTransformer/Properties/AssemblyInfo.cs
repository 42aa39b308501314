// Stand-in protocol transformer: the transformer classes of this assembly, as the transformer manager looks them up.
using System.Reflection;
using Fdt.Transformers;
using SimTransformer;

[assembly: AssemblyVersion("1.0.0.0")]
[assembly: TransformerType(
    DtmParameterSchemaTransformerType = typeof(SimBusParameterSchemaTransformer),
    FdtChannelParameterSchemaTransformerType = typeof(FdtChannelParameterSchemaTransformer),
    FdtCommunicationSchemaTransformerType = typeof(SimBusCommunicationSchemaTransformer),
    FdtScanSchemaTransformerType = typeof(FdtScanSchemaTransformer2))]
