// Stand-in for the FDT 3 common components: the messaging of a DTM with its web user interface, in JSON form.
namespace Fdt.Fits
{
    public interface IDtmUiMessagingJson
    {
    }
}
