using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Fdt;
using Fdt.Deployment;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime
{
	/// <summary>
	/// Performs the component installation.
	/// </summary>
	internal class DtmInstaller : IDTMInstaller
	{
		/// <summary>
		/// Only one pending operation is tracked; calling Begin again replaces it, and End for the
		/// earlier result then fails.
		/// </summary>
		private AsyncResult _syncResult;

		private Exception _installerException;

		/// <summary>
		/// Gets or sets the setup manifest.
		/// </summary>
		/// <value>The setup manifest.</value>
		public SetupManifest Manifest { get; set; }

		/// <summary>
		/// Begins the installation.
		/// </summary>
		/// <param name="options">The options object to configure the installation process.</param>
		/// <param name="progress">The progress callback.</param>
		/// <param name="asyncState">The async state.</param>
		/// <param name="callback">The async callback.</param>
		/// <exception cref="DTMInstallerException"/>
		/// <exception cref="Fdt.Exceptions.FdtInvalidArgumentException"/>
		/// <exception cref="Fdt.FdtInvalidReferenceException"/>
		/// <returns>Async result.</returns>
		public IAsyncResult BeginInstallation(DTMInstallerOptions options, AsyncCallback callback, ProgressCallback progress, object asyncState)
		{
			_syncResult = new AsyncResult(callback, asyncState);
			_dtmInstallerOptions = options;
			_installerException = null;

			// The installer runs on a background thread, so it does not keep the process alive at
			// shutdown.
			ThreadStart job = RunInstallation;
			Thread thread = new Thread(job)
			{
				Name = "DtmInstaller Job", 
				IsBackground = true
			};
			thread.Start();

			return _syncResult;
		}

        private DTMInstallerOptions _dtmInstallerOptions;

		/// <summary>
		/// Ends the installation.
		/// </summary>
		/// <param name="asyncResult">The async result.</param>
		/// <exception cref="DTMInstallerException"/>
		/// <exception cref="Fdt.Exceptions.FdtInvalidArgumentException"/>
		/// <exception cref="Fdt.FdtInvalidReferenceException"/>
		public void EndInstallation(IAsyncResult asyncResult)
		{
			if (asyncResult == null)
			{
				throw new ArgumentNullException("asyncResult");
			}

			if (asyncResult != _syncResult)
			{
                throw new FdtInvalidReferenceException();
			}

			// This blocks until DoInstallation signals completion, and only then reads the exit
			// code.
			_syncResult.AsyncWaitHandle.WaitOne();

			if (_installerException != null)
			{
				throw new DTMInstallerException(_installerException.Message);
			}

			// Any non-zero msiexec exit code is reported, with the code appended to the message.
			if (_installerExitCode != 0)
			{
				throw new DTMInstallerException(RuntimeFrameResources.DtmInstallerExceptionWindowsInstallerFailed + _installerExitCode);
			}
		}

        private int _installerExitCode;

		#region Service functions

		/// <summary>
		/// Gets the logging folder path.
		/// </summary>
		/// <returns>The logging folder path.</returns>
		private static string GetLoggingFolderPath()
		{
			string logFilePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
			// The log folder sits under the per-user local application data folder.
			logFilePath = Path.Combine(logFilePath, "SydaRio\\fdtCONTAINER3\\DTMInstallationsLog");
			// Needed if the user did not install fdtCONTAINER with PrepareClient command
			if (!Directory.Exists(logFilePath))
			{
				Directory.CreateDirectory(logFilePath);
			}

			return logFilePath;
		}

        private static Version GetWindowsInstallerVersion()
        {
            // msi.dll File Version	3.1.4001.1831
            FileVersionInfo versionInfo;
            string systemInstaller = Path.Combine(Environment.SystemDirectory, "msi.dll");

            try
            {
                versionInfo = FileVersionInfo.GetVersionInfo(systemInstaller);
                // Only the major and minor parts are kept, for example 3.1 from 3.1.4001.1831.
                return new Version(versionInfo.FileMajorPart, versionInfo.FileMinorPart);
            }
            catch (FileNotFoundException)
            {
            }

            return null;
        }

        /// <summary>
        /// Removes double quotes so that a value cannot leave its quoted argument.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns>The value without double quotes.</returns>
        private static string RemoveQuotes(string value)
        {
            // Quotes are removed so that every value stays inside its quoted argument; null passes
            // through unchanged.
            return value == null ? null : value.Replace("\"", string.Empty);
        }

		/// <summary>
		/// Runs the installation and completes the pending result if it fails.
		/// </summary>
		private void RunInstallation()
		{
			try
			{
				DoInstallation();
			}
			catch (Exception ex)
			{
				_installerException = ex;
				_syncResult.SetComplete();
			}
		}

		/// <summary>
		/// Does the installation.
		/// </summary>
		private void DoInstallation()
		{
			// Through cmd "start /wait" the call blocks until msiexec exits, and its exit code is
			// passed back.
			string commandLine = "/c start /MIN /wait msiexec.exe /i ";
			commandLine += "\"" + RemoveQuotes(this.Manifest.SetupUrl.LocalPath) + "\"";

			// create logging call
			string logFilePath = GetLoggingFolderPath();
			string logFileName = Manifest.SetupName + ".log";
			logFilePath = Path.Combine(logFilePath, logFileName);
            commandLine += " /l*v \"" + RemoveQuotes(logFilePath) + "\"";

            // The DTM properties are passed only when a part is disabled; otherwise the package
            // defaults apply.
            if (!_dtmInstallerOptions.InstallDtmBl)
                commandLine += " FDT20_DTMBO=\"False\"";

            if (!_dtmInstallerOptions.InstallDtmUi)
                commandLine += " FDT20_DTMUI=\"False\"";

            if (!String.IsNullOrEmpty(_dtmInstallerOptions.LicenseKey))
                commandLine += " FDT20_LICENSEKEY=\"" + RemoveQuotes(_dtmInstallerOptions.LicenseKey) + "\"";

            if (_dtmInstallerOptions.ProductFeatures != null &&
                _dtmInstallerOptions.ProductFeatures.Count > 0)
            {
                commandLine += " ADDLOCAL=\"";
                // Feature names are joined with semicolons inside one quoted ADDLOCAL value, for
                // example ADDLOCAL="A;B".
                for (int i = 0; i < _dtmInstallerOptions.ProductFeatures.Count; i++)
                {
                    commandLine += RemoveQuotes(_dtmInstallerOptions.ProductFeatures[i].FeatureName);
                    if (i < _dtmInstallerOptions.ProductFeatures.Count - 1)
                    {
                        commandLine += ";";
                    }
                }

                commandLine += "\"";
            }

			ProcessStartInfo processStartInfo = new ProcessStartInfo("cmd.exe", commandLine);
            /* In FDT1 ShellExecute was used. With the current implementation the
             * setup is now started with the processStartInfo but the window is hidden.*/
            processStartInfo.WindowStyle = ProcessWindowStyle.Hidden;

            Process process = Process.Start(processStartInfo);
			// This waits without a timeout, so the call only completes when the installer
			// finishes.
			process.WaitForExit();

			_installerExitCode = process.ExitCode;
			// The exit code is stored before SetComplete, so EndInstallation reads the final value
			// after its wait.
			_syncResult.SetComplete();
		}
		#endregion
	}
}
