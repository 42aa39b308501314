// Stand-in for the FDT 2 common components: a DTM user interface asks the frame to close it.

namespace Fdt.Dtm.Ui
{
    public delegate void CloseMeRequestHandler();
}
