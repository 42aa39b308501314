/*
 * Three execution modes: none, getting a control, or opening a window.
 */
namespace PWDO_FDT.Classes
{
    internal enum enumExecuteFunctionMode
    {
        None,
        GetControl,
        OpenWindow
    }
}
