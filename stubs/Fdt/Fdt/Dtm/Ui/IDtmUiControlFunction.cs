// Stand-in for the FDT 2 common components: a DTM user interface that provides a control the frame hosts.

namespace Fdt.Dtm.Ui
{
    public interface IDtmUiControlFunction : IDtmUiFunction
    {
        object CreateControl();
        void ControlLoaded();
    }
}
