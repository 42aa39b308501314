// Stand-in for the FDT 2 common components: the buttons of a message box a DTM asks the frame to show.
namespace Fdt.Frame.Ui
{
    public enum MessageBoxButton
    {
        OK,
        OkCancel,
        YesNoCancel,
        YesNo,
        OKCancel = OkCancel
    }
}
