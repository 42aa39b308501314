// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer FdtChannelParameterSchemaTransformer.
namespace Fdt.Transformers
{
    public class FdtChannelParameterSchemaTransformer
    {
    }
}
