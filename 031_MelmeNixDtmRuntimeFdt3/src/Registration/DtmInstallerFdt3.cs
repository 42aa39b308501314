using System.IO;

namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    using System;
    using System.Diagnostics;
    using System.Threading;
    using Fdt;
    using Fdt.Deployment;
    using MelmeNix.DtmRuntime.Fdt3.Registration.Actions;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt3;
    using DtmRuntimeFdt3Resources = MelmeNix.DtmRuntime.Fdt3.Resources.DtmRuntimeFdt3Resources;

    /// <summary>
    /// Implements the IDtmInstallerFdt3 interface.
    /// </summary>
    internal partial class DtmInstallerFdt3 : IDtmInstallerFdt3
    {
        /// <summary>
        /// Async operation result;.
        /// </summary>
        private AsyncResult asyncResult;

        /// <summary>
        /// Installer options.
        /// </summary>
        private DtmInstallerOptionsFdt3 installOptions;

        /// <summary>
        /// Installer process exit code were an error occurs.
        /// </summary>
        private int exitCode;

        /// <summary>
        /// The DTM Package Manifest.
        /// </summary>
        private DtmPackageManifest dtmPackageManifest;

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmInstallerFdt3"/> class.
        /// </summary>
        public DtmInstallerFdt3()
        {
        }

        /// <summary>
        /// Gets or sets the package manifest.
        /// </summary>
        public DtmPackageManifest Manifest
        {
            get { return this.dtmPackageManifest; }
            set { this.dtmPackageManifest = value; }
        }

        /// <summary>
        /// Begins the DTM installation.
        /// </summary>
        /// <param name="options">Installer options.</param>
        /// <param name="callback">Reference to async callback.</param>
        /// <param name="progressCallback">Reference to progress callback.</param>
        /// <param name="state">Caller state.</param>
        /// <returns>Returns the async operation result.</returns>
        public IAsyncResult BeginInstallation(DtmInstallerOptionsFdt3 options, AsyncCallback callback,
            ProgressCallback progressCallback,
            object state)
        {
            // The result and options are replaced on each call, so only the most recent
            // installation can be ended.
            this.asyncResult = new AsyncResult(callback, state);
            this.installOptions = options;

            // delegate all work to an woker thread
            ThreadStart threadStart = this.Install;
            // As a background thread it does not keep the process alive on shutdown, so an
            // installation can be cut off.
            Thread thread = new Thread(threadStart) { Name = t.ek(775145169), IsBackground = true };
            thread.Start();

            return this.asyncResult;
        }

        /// <summary>
        /// Ends the DTM installation.
        /// </summary>
        /// <param name="asyncResult">Reference to async operation result.</param>
        public void EndInstallation(IAsyncResult asyncResult)
        {
            if (asyncResult == null)
            {
                throw new ArgumentNullException(t.ek(775145204));
            }

            // Only the result returned by the most recent BeginInstallation is accepted.
            if (asyncResult != this.asyncResult)
            {
                throw new FdtInvalidReferenceException();
            }

            // This blocks until the worker thread signals completion, and only then is exitCode
            // read.
            this.asyncResult.AsyncWaitHandle.WaitOne();

            // A nonzero installer exit code becomes an exception that includes the code.
            if (this.exitCode != 0)
            {
                throw new Runtime.Exceptions.DTMInstallerException(
                    DtmRuntimeFdt3Resources.DtmInstallerExceptionWindowsInstallerFailed
                    + this.exitCode.ToString());
            }
        }

        /// <summary>
        /// Gets the local application data path.
        /// </summary>
        /// <returns>Local application data path.</returns>
        private static string GetLocalApplicationDataPath()
        {
            var localApplicationDataFolder =
                Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);

            localApplicationDataFolder = Path.Combine(localApplicationDataFolder, t.ek(775145211));
            // The folder is created on first use so that callers can write to it straight away.
            if (!Directory.Exists(localApplicationDataFolder))
            {
                Directory.CreateDirectory(localApplicationDataFolder);
            }

            return localApplicationDataFolder;
        }

        /// <summary>
        /// Gets the installer version.
        /// </summary>
        /// <returns>Installer version.</returns>
        private static Version GetInstallerVersion()
        {
            var path = Path.Combine(Environment.SystemDirectory, t.ek(775145143));

            try
            {
                var fileVersionInfo = FileVersionInfo.GetVersionInfo(path);
                // Only the major and minor parts are kept; for example file version 5.0.19041.1
                // becomes 5.0.
                return new Version(fileVersionInfo.FileMajorPart, fileVersionInfo.FileMinorPart);
            }
            catch (FileNotFoundException)
            {
                // A missing installer file yields null, which callers must handle.
                return null;
            }
        }
    }
}
