// Stand-in for the FDT 2 common components: the icon of a message box a DTM asks the frame to show.
namespace Fdt.Frame.Ui
{
    public enum MessageBoxImage
    {
        None,
        Error,
        Question,
        Warning,
        Information,
        Hand = Error,
        Exclamation = Warning,
        Asterisk = Information
    }
}
