using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Runtime.Serialization;
using Fdt;
using Fdt.Deployment;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A <see cref="ISetupManifestReader"/> implementation that reads setup manifest files from a file system folder.
    /// </summary>
    /// <remarks>If no folder path is passed to the
    ///   <a href="Runtime.FileSystemSetupManifestReader.FileSystemSetupManifestReader.Overload_Runtime_FileSystemSetupManifestReader__ctor_System_String_.htm">
    ///     constructor</a>, no manifests will be read.</remarks>
    internal class FileSystemSetupManifestReader : ISetupManifestReader
    {
        /// <summary>
        /// The folder path that contains the manifest files.
        /// </summary>
        private readonly string _manifestFilesFolderPath;

        /// <summary> The result of the asynchronous operation. </summary>
        private AsyncResult _syncResult;

        /// <summary>
        /// Initializes a new instance of the <see cref="FileSystemSetupManifestReader" /> class.
        /// </summary>
        public FileSystemSetupManifestReader()
        {
            // An empty path makes EndReadSetupManifests skip the folder scan and return an empty
            // collection.
            _manifestFilesFolderPath = string.Empty;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FileSystemSetupManifestReader" /> class.
        /// </summary>
        /// <param name="folderPath">The file system folder path.</param>
        public FileSystemSetupManifestReader(string folderPath)
        {
            _manifestFilesFolderPath = folderPath;
        }

        #region ISetupManifestReader Members

        /// <summary>
        /// Begins to read the setup manifests asynchronously.<p>Note that the manifest files are read within the EndReadSetupManifests method.</p>
        /// </summary>
        /// <param name="callback">The callback, that is called after the setup manifests were read successfully.<br />This method will be called from the DTM Framework's main thread context.</param>
        /// <param name="progress">The progress callback.</param>
        /// <param name="asyncState"> The asynchronous state, i.e. user defined data that differentiates the asynchronous call.</param>
        /// <returns>The IAsyncResult for the asynchronous call.</returns>
        public IAsyncResult BeginReadSetupManifests(AsyncCallback callback, ProgressCallback progress, object asyncState)
        {
            // Nothing is read here and the callback is not invoked by this method; the result is
            // only remembered so EndReadSetupManifests can check that it receives the same object.
            _syncResult = new AsyncResult(callback, asyncState);

            return _syncResult;
        }

        /// <summary>
        /// Ends the asynchronous operation <a href="Runtime.FileSystemSetupManifestReader.BeginReadSetupManifests.htm">
        ///   BeginReadSetupManifests</a>. Reads the setup manifest files.
        /// </summary>
        /// <param name="asyncResult">The asynchronous state information.</param>
        /// <returns>The list of GAF setup information structs.</returns>
        public ReadOnlyCollection<DtmSetupInfo> EndReadSetupManifests(IAsyncResult asyncResult)
        {
            // Only the result from the most recent BeginReadSetupManifests call is accepted,
            // because each Begin call replaces the stored result.
            if (asyncResult != _syncResult)
            {
                throw new FdtInvalidReferenceException();
            }

            List<DtmSetupInfo> setuoManifestList = new List<DtmSetupInfo>();

            // A null or empty folder path gives an empty collection rather than an exception.
            if (string.IsNullOrEmpty(_manifestFilesFolderPath) == false)
            {
                DirectoryInfo dirInfo = new DirectoryInfo(_manifestFilesFolderPath);
                List<string> manifestFilePaths = new List<string>();

                // Missing folders and denied access are not caught here, so those exceptions from
                // DirectoryInfo reach the caller of EndReadSetupManifests.
                GetAllManifestFiles(manifestFilePaths, dirInfo);

                foreach (string manifestFilePath in manifestFilePaths)
                {
                    DtmSetupInfo setupManifest = LoadSetupManifest(manifestFilePath);
                    // Files that could not be read or deserialized give null and are left out, so
                    // one bad manifest does not stop the others from loading.
                    if (setupManifest != null)
                    {
                        setuoManifestList.Add(setupManifest);
                    }
                }
            }

            return new ReadOnlyCollection<DtmSetupInfo>(setuoManifestList);
        }

        /// <summary>
        /// Creates a <see cref="IDTMInstaller"/> for the given <see cref="SetupManifest"/>.
        /// </summary>
        /// <param name="setupManifest">The setup manifest needed for initializing the <see cref="IDTMInstaller"/>.</param>
        /// <returns>The <see cref="IDTMInstaller"/></returns>
        public IDTMInstaller CreateInstaller(SetupManifest setupManifest)
        {
            // The installer only holds the manifest; no file is read or checked at this point.
            DtmInstaller dtmInstaller = new DtmInstaller { Manifest = setupManifest };

            return dtmInstaller;
        }

        #endregion

        /// <summary>
        /// Gets the full paths of all setup manifest files of dirInfo including sub folders.
        /// </summary>
        /// <param name="filePaths">The full manifest file paths.</param>
        /// <param name="dirInfo">The dir info.</param>
        private static void GetAllManifestFiles(ICollection<string> filePaths, DirectoryInfo dirInfo)
        {
            // The pattern matches names ending in ".setup.manifest", for example
            // "driver.setup.manifest".
            FileInfo[] manifestFileInfos = dirInfo.GetFiles("*.setup.manifest");
            foreach (FileInfo manifestFileInfo in manifestFileInfos)
            {
                filePaths.Add(manifestFileInfo.FullName);
            }

            // Recursion has no depth limit and no cycle check, so a linked folder that points back
            // up the tree is walked again.
            DirectoryInfo[] subDirectories = dirInfo.GetDirectories();
            foreach (var subDirectory in subDirectories)
            {
                GetAllManifestFiles(filePaths, subDirectory);
            }
        }

        /// <summary>
        /// Loads the setup manifest file.
        /// </summary>
        /// <param name="filePath">The path to setup manifest file.</param>
        /// <returns>An instance of <see cref="DtmSetupInfo"/> or <b>null</b>.</returns>
        private static DtmSetupInfo LoadSetupManifest(string filePath)
        {
            // materialize whole setup manifest XML file, so that the file can be closed and deleted immediately
            string setupManifestXml;
            try
            {
                // Only IOException is turned into null; UnauthorizedAccessException and other
                // failures are passed to the caller.
                setupManifestXml = File.ReadAllText(filePath);
            }
            catch (IOException)
            {
                return null;
            }
            
            DtmSetupInfo dtmSetupInfo = null;
            try
            {
                // Only SerializationException is caught; any other exception thrown during
                // deserialization or path resolution reaches the caller.
                SetupManifest setupManifest = setupManifestXml.Deserialize<SetupManifest>();

                if (setupManifest != null)
                {
                    // The manifest is changed in place before it is wrapped, so later consumers
                    // see the absolute setup location.
                    ResolveAbsolutePath(filePath, setupManifest);
                    dtmSetupInfo = new DtmSetupInfo(setupManifest, null);
                }
            }
            catch (SerializationException)
            { }

            return dtmSetupInfo;
        }

        /// <summary>
        /// Resolves a relative setup URL against the base path specified by <paramref name="filePath"/>.
        /// </summary>
        /// <param name="filePath">The file path of the setup.manifest file.</param>
        /// <param name="setupManifest">The setup manifest.</param>
        private static void ResolveAbsolutePath(String filePath, SetupManifest setupManifest)
        {
            Uri setupUri = setupManifest.SetupUrl;
            // Absolute URIs are kept unchanged; only relative ones are resolved against the
            // manifest's folder.
            if (!setupUri.IsAbsoluteUri)
            {
                // GetDirectoryName returns null or empty for a root path, and in that case the
                // relative URI is kept as it is.
                string basePath = Path.GetDirectoryName(filePath);
                if (!string.IsNullOrEmpty(basePath))
                {
                    // For example, "C:\Dtms\A\x.setup.manifest" with "setup\install.exe" gives
                    // "C:\Dtms\A\setup\install.exe".
                    string absPath = Path.Combine(basePath, setupUri.OriginalString);
                    setupManifest.SetupUrl = new Uri(absPath);
                }
            }
        }
    }
}
