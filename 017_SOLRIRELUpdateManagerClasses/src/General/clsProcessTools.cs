/*
 * Starts external programs through the Process class. RunShellExecute opens a file with its
 * associated program and reports only whether the start succeeded. Execute runs a program with
 * optional arguments, a hidden window and elevation, and can poll for its end with a cancel
 * callback.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;

namespace SOLRIREL.UpdateManager.Classes.General
{
    public class clsProcessTools
    {
        /// <summary>
        /// Returns false instead of throwing when the start fails. With ErrorDialog set, Windows
        /// may show its own error dialog for that failure.
        /// </summary>
        public static bool RunShellExecute(string file)
        {
            bool retValue = false;
            Process fileopen = new Process();
            fileopen.StartInfo.ErrorDialog = true;
            fileopen.StartInfo.FileName = file;
            fileopen.StartInfo.UseShellExecute = true;
            try
            {
                fileopen.Start();
                retValue = true;
            }
            catch
            {
            }
            return retValue;
        }
        public static int Execute(string file, string cmdline = null, CancelEventHandler cancelhandler = null, bool hide = false, 
            bool requiresadminrights = false, bool waitendprocess = false)
        {
            int retcode = 0;
            CancelEventArgs cea = new CancelEventArgs();
            using (Process process = new Process())
            {
                if (hide)
                {
                    process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    process.StartInfo.CreateNoWindow = true;
                }
                if (requiresadminrights)
                {
                    process.StartInfo.Verb = "runas";
                }
                process.StartInfo.FileName = file;
                // The program's folder becomes the working directory, so a bare file name without
                // a folder gives an empty working directory.
                process.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(file);
                if (!string.IsNullOrEmpty(cmdline))
                {
                    process.StartInfo.Arguments = cmdline;
                }
                try
                {
                    process.Start();
                    if (waitendprocess)
                    {
                        // Polls every 100 ms. Before each wait the handler may set Cancel, which
                        // throws OperationCanceledException. Disposing the Process object does not
                        // end the started program.
                        do
                        {
                            if (!process.HasExited && cancelhandler != null)
                            {
                                cancelhandler.Invoke(process, cea);
                                if (cea.Cancel)
                                    throw new OperationCanceledException();
                            }
                        } while (!process.WaitForExit(100));
                        // Without waiting, the method returns 0 rather than an exit code.
                        retcode = process.ExitCode;
                    }
                }
                catch (Win32Exception ex)
                {
                    // This is the code a runas start reports when the user declines the elevation
                    // prompt, so it becomes the same cancellation the callback produces.
                    if (ex.NativeErrorCode == ERROR_CANCELLED)
                        throw new OperationCanceledException();
                    throw ex;
                }
            }
            return retcode;
        }

        const int ERROR_CANCELLED = 1223; //Windows Error Code
    }
}
