// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer DtmParameterSchemaTransformer.
namespace Fdt.Transformers
{
    public class DtmParameterSchemaTransformer
    {
    }
}
