// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer FdtCommunicationSchemaTransformer.
namespace Fdt.Transformers
{
    public class FdtCommunicationSchemaTransformer
    {
    }
}
