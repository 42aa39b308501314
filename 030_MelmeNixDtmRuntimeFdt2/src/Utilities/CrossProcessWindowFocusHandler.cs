using System.Windows;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// A WPF element hosted in a window of the frame (possibly of another process) takes the keyboard focus when the
    /// user clicks into it.
    /// </summary>
    internal static class CrossProcessWindowFocusHandler
    {
        public static void HandleFocus(UIElement element)
        {
            element.Focusable = true;
            element.PreviewMouseDown += (sender, args) => element.Focus();
        }
    }
}
