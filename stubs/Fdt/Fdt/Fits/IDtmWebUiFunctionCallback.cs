// Stand-in for the FDT 3 common components: callbacks of a web user interface function to the frame.
namespace Fdt.Fits
{
    public interface IDtmWebUiFunctionCallback
    {
    }
}
