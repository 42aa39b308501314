// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtDialog.
namespace Ralronex.Fdt100
{
    public interface IFdtDialog
    {
        string UserDialog(string dialogSpecification, string contextString);
    }
}
