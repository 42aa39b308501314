// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtActiveX.
namespace Ralronex.Fdt100
{
    public interface IFdtActiveX
    {
        bool CloseActiveXControlRequest(string itemId);
        bool OpenActiveXControlRequest(string itemId, string activeXContext);
    }
}
