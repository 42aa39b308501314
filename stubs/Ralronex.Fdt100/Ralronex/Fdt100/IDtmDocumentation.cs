// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmDocumentation.
namespace Ralronex.Fdt100
{
    public interface IDtmDocumentation
    {
        string GetDocumentation(string functionCall);
    }
}
