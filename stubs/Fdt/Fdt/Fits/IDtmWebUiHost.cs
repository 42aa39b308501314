// Stand-in for the FDT 3 common components: the frame's host (browser) of a web user interface.
namespace Fdt.Fits
{
    public interface IDtmWebUiHost
    {
        IDtmWebUiFunction DtmWebUiFunction { get; }

        IDtmWebUiMessageEvents DtmWebUiMessageEvents { get; }
    }
}
