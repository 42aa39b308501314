// Stand-in for the FDT 2 common components: raised when a DTM user interface enters or leaves service mode.

namespace Fdt.Dtm.Ui
{
    public delegate void ServiceModeActiveChangedHandler(bool serviceModeIsActive, string descriptor);
}
