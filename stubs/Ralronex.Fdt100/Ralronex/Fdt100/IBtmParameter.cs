// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IBtmParameter.
namespace Ralronex.Fdt100
{
    public interface IBtmParameter
    {
        string GetParameters(string parameterPath);
        bool SetParameters(string parameterPath, string parameters);
    }
}
