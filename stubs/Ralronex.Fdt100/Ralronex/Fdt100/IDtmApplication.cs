// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmApplication.
namespace Ralronex.Fdt100
{
    public interface IDtmApplication
    {
        bool StartApplication(string invokeId, string functionCall, string windowTitle);
        bool ExitApplication(string invokeId);
    }
}
