// Stand-in for the FDT 2 common components: the button the user pressed in a message box.
namespace Fdt.Frame.Ui
{
    public enum MessageBoxResult
    {
        None,
        OK,
        Cancel,
        Yes,
        No
    }
}
