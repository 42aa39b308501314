// Stand-in for the FDT 2 common components (Fdt.Transformers): names the transformer classes of a protocol
// transformer assembly (set on the assembly).
using System;

namespace Fdt.Transformers
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false)]
    public sealed class TransformerTypeAttribute : Attribute
    {
        public Type DtmParameterSchemaTransformerType { get; set; }

        public Type FdtChannelParameterSchemaTransformerType { get; set; }

        public Type FdtCommunicationSchemaTransformerType { get; set; }

        public Type FdtScanSchemaTransformerType { get; set; }
    }
}
