/*
 * Runs msiexec on the manifest's package file, waits until it exits, keeps its exit code and then
 * completes the async result.
 */
using System.Diagnostics;
using System.Globalization;
using System.IO;

namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    /// <summary>
    /// The installation itself: the Windows Installer installs the package the manifest names and logs to the local
    /// application data folder.
    /// </summary>
    internal partial class DtmInstallerFdt3
    {
        private void Install()
        {
            try
            {
                var package = this.dtmPackageManifest.PackageFile.LocalPath;
                // The log file is named after the package's base name: for a package Setup.msi,
                // the log is Setup.log.
                var logFile = Path.Combine(GetLocalApplicationDataPath(), Path.GetFileNameWithoutExtension(package) + ".log");
                // The /qn switch is added only when options were given and Silent is set.
                var arguments = string.Format(CultureInfo.InvariantCulture, "/i \"{0}\" /l*v \"{1}\"{2}", package, logFile,
                    this.installOptions != null && this.installOptions.Silent ? " /qn" : string.Empty);
                using (var process = Process.Start(new ProcessStartInfo("msiexec", arguments) { UseShellExecute = false }))
                {
                    process.WaitForExit();
                    this.exitCode = process.ExitCode;
                }
            }
            finally
            {
                // This sits in finally, so waiters are released even when Process.Start or a path
                // lookup throws; exitCode then keeps its earlier value.
                this.asyncResult.SetComplete();
            }
        }
    }
}
