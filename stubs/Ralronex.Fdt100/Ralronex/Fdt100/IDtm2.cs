// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtm2.
namespace Ralronex.Fdt100
{
    public interface IDtm2
    {
        bool Environment2(string systemTag, IFdtContainer container, string environmentInformation);
        bool SetSystemGuiLabel(string systemGuiLabel);
    }
}
