// Stand-in for the FDT 3 common components: the messaging the frame offers a web user interface.
namespace Fdt.Fits
{
    public interface IDtmWebUiMessaging
    {
    }
}
