// Stand-in for the FDT 2 common components: where a DTM user interface takes its values from.

namespace Fdt.Dtm.Ui
{
    public enum DataSource
    {
        Offline,
        Online
    }
}
