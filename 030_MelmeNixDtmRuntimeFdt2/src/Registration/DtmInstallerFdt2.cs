/*
 * Installs a DTM setup package by running msiexec silently on a background thread, behind a
 * Begin/End asynchronous pattern. BeginInstallation stores the options and a new AsyncResult, then
 * starts RunInstallation. That method builds the msiexec command line from Manifest and the
 * options, waits for the process, records its exit code and completes the result. EndInstallation
 * blocks on that result and throws if the exit code is not zero. Manifest must be set before
 * BeginInstallation, because the worker thread reads SetupUrl and SetupName from it.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Fdt;
using Fdt.Deployment;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
	/// <summary>
	/// Class which handles DTM related setup action via the Windows Installer.
	/// </summary>
    internal class DtmInstallerFdt2 : IDtmInstallerFdt2
    {
        /// <summary>
        /// Holds the result of the latest BeginInstallation only. EndInstallation accepts no other
        /// result, and the worker completes this one.
        /// </summary>
        private AsyncResult pendingResult;
        private DtmInstallerOptionsFdt2 options;
        /// <summary>
        /// Written by the worker thread before it completes the result, and read by EndInstallation
        /// only after waiting on that result.
        /// </summary>
        private int exitCode;
		private SetupManifest manifest;

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmInstallerFdt2"/> class.
        /// </summary>
		public DtmInstallerFdt2()
        {
        }

		/// <summary>
		/// Gets or sets the setup manifest.
		/// </summary>
		/// <value>The setup manifest.</value>
		public SetupManifest Manifest
		{
			get { return this.manifest; }
			set { this.manifest = value; }
		}

        /// <summary>
        /// The DTM runtime Windows Installer API properties.
        /// </summary>
        /// <param name="installerOptions">The DTM installer options.</param>
        /// <param name="callback">The callback delegate.</param>
        /// <param name="progressCallback">The progress callback delegate.</param>
        /// <param name="state">The user state object.</param>
        /// <returns>An <see cref="IAsyncResult"/> instance.</returns>
        public IAsyncResult BeginInstallation( DtmInstallerOptionsFdt2 installerOptions, AsyncCallback callback, ProgressCallback progressCallback, object state )
        {
            this.pendingResult = new AsyncResult( callback, state );
            this.options = installerOptions;

            // As a background thread, it does not keep the process alive if the application exits
            // while msiexec is still running.
            Thread installationThread = new Thread( RunInstallation ) { Name = "Fdt2DtmInstallation", IsBackground = true };
            installationThread.Start();

            return this.pendingResult;
        }

        /// <summary>
        /// Handles the asynchronous operation completion.
        /// </summary>
        /// <param name="asyncResult">The <see cref="IAsyncResult"/> instance.</param>
        public void EndInstallation( IAsyncResult asyncResult )
		{
			if( asyncResult == null )
			{
                throw new ArgumentNullException( "asyncResult" );
			}

			if( asyncResult != this.pendingResult )
			{
				throw new FdtInvalidReferenceException();
			}

			// Waiting here guarantees that exitCode has been set by the worker before it is
			// checked.
			this.pendingResult.AsyncWaitHandle.WaitOne();

			if( this.exitCode != 0 )
			{
                // The numeric exit code is appended to the resource text, so an exit code of 5
                // yields that message followed by "5".
                throw new DTMInstallerException( DtmRuntimeFdt2Resources.DtmInstallerExceptionWindowsInstallerFailed + this.exitCode );
			}
        }

        private static String GetDestinationFolder()
		{
            String folder = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            folder = Path.Combine( folder, "FDT2.0" );

            if( !Directory.Exists( folder ) )
            {
                Directory.CreateDirectory( folder );
            }

            return folder;
		}

        /// <summary>
        /// Doubles each embedded quote so the value stays inside its surrounding quotes. For
        /// example, a"b becomes a""b.
        /// </summary>
        private static String EscapeArgumentValue( String value )
        {
            return value.Replace( "\"", "\"\"" );
        }

        private void RunInstallation()
        {
            // /qn runs the installation with no user interface, and /i installs the package given
            // by the setup URL's local path.
            String arguments = "/qn /i ";
            arguments += $"\"{EscapeArgumentValue( this.Manifest.SetupUrl.LocalPath )}\"";

            String destinationPath = GetDestinationFolder();
            // The target is SetupName plus ".msi" inside a per-user "FDT2.0" folder under local
            // application data, which GetDestinationFolder creates if it is missing.
            String packageName = this.Manifest.SetupName + ".msi";
            destinationPath = Path.Combine( destinationPath, packageName );

            arguments += " DESTINATIONPATH=\"" + EscapeArgumentValue( destinationPath ) + "\"";

            if( !this.options.InstallDtmBl )
            {
                arguments += " ADDLOCAL=\"DTM_UI,FDT_Basics\"";
            }

            if( !this.options.InstallDtmUi )
            {
                arguments += " ADDLOCAL=\"BL,FDT_Basics\"";
            }

            if( !string.IsNullOrEmpty( this.options.LicenseKey ) )
            {
                arguments += $" PACKAGEKEY=\"{EscapeArgumentValue( this.options.LicenseKey )}\"";
            }

            if( ( this.options.ProductFeatures != null ) && this.options.ProductFeatures.Count > 0 )
            {
                arguments += " ADDLOCAL=\"";

                // Joins the feature names with commas. Features A and B give ADDLOCAL="A,B", and a
                // null name contributes an empty entry.
                for( Int32 index = 0; index < this.options.ProductFeatures.Count; index++ )
                {
                    arguments += EscapeArgumentValue( this.options.ProductFeatures[index].FeatureName ?? String.Empty );

                    if( index < this.options.ProductFeatures.Count - 1 )
                    {
                        arguments += ",";
                    }
                }

                arguments += "\"";
            }

            Process installerProcess = Process.Start( new ProcessStartInfo( "msiexec", arguments ) { WindowStyle = ProcessWindowStyle.Hidden } );
            // Blocks only the worker thread until msiexec exits.
            installerProcess.WaitForExit();
            this.exitCode = installerProcess.ExitCode;

            // Signals the wait handle and releases any caller blocked in EndInstallation.
            this.pendingResult.SetComplete();
        }
    }
}
