/*
 * Options and format strings used to assemble the command line of the FDT 1.2 surrogate process.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Command line arguments of the FDT 1.2 surrogate process.</summary>
    internal static class CommandLineConstants
    {
        internal const string StartAsHighIntegrityProcess = "-highIntegrity";
        internal const string UseBtmAdmin = "-btm";
        internal const string StartServer = "-startServer";
        internal const string RunAsDLL = "-dll";
        /// <summary>
        /// A value is appended directly after the colon, with no space.
        /// </summary>
        internal const string SurrogateProcessBitSetting = "-bits:";
        internal const string EscapedSpaceCharacter = " ";
        /// <summary>
        /// Wraps an argument in double quotes, so a path containing spaces stays one argument.
        /// StandardFormatString instead puts a space in front as the separator.
        /// </summary>
        internal const string EncaseInParenthesisFormatString = "\"{0}\"";
        internal const string StandardFormatString = " {0}";
        internal const string SurrogateDpiAwareNotDpiAware = "-dpiUnaware";
        internal const string SurrogateDpiAwareSystemDpi = "-dpiSystemAware";
        internal const string SurrogateDpiAwarePerMonitor = "-dpiPerMonitorAware";
    }
}
