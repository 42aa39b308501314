// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IBtmActiveXControl.
namespace Ralronex.Fdt100
{
    public interface IBtmActiveXControl
    {
        bool Init(string invokeId, string functionCall, IBtm btm);
        bool PrepareToRelease();
    }
}
