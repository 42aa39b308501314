// Stand-in for the FDT 2 common components: the standard actions a DTM user interface can offer.

namespace Fdt.Dtm.Ui
{
    public enum StandardActionId
    {
        Ok,
        Cancel,
        Help
    }
}
