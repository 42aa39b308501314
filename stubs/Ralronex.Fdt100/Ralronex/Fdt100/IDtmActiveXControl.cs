// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmActiveXControl.
namespace Ralronex.Fdt100
{
    public interface IDtmActiveXControl
    {
        bool Init(string invokeId, string functionCall, IDtm dtm);
        bool PrepareToRelease();
    }
}
