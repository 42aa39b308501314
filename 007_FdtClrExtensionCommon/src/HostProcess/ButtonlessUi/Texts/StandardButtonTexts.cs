namespace Fdt.ClrExtension.Common.HostProcess.ButtonlessUi.Texts
{
    /// <summary>
    /// The captions of the standard buttons. The repository holds no texts for them, so each
    /// caption is the resource's own name.
    /// </summary>
    internal static class StandardButtonTexts
    {
        internal static string Ok
        {
            get { return "Ok"; }
        }

        internal static string Cancel
        {
            get { return "Cancel"; }
        }

        internal static string Apply
        {
            get { return "Apply"; }
        }

        internal static string Close
        {
            get { return "Close"; }
        }
    }
}
