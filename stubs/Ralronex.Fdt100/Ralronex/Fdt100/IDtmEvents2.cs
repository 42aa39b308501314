// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmEvents2.
namespace Ralronex.Fdt100
{
    public interface IDtmEvents2
    {
        void OnStateChanged(string commandId, string result);
    }
}
