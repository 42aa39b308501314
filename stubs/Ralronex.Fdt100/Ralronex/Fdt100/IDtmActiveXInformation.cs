// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmActiveXInformation.
namespace Ralronex.Fdt100
{
    public interface IDtmActiveXInformation
    {
        string GetActiveXProgId(string functionCall);
    }
}
