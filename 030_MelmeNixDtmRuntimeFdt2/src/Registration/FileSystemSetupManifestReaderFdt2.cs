/*
 * Reads .setup manifests from every level of a root folder given at construction. The async pair
 * does all its work inside End: Begin only records an AsyncResult, which End must receive back.
 * Each file is deserialized into a SetupManifest, and a relative SetupUrl is resolved against the
 * file's folder. Files that cannot be read as IO or cannot be deserialized are skipped.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Runtime.Serialization;
using Fdt;
using Fdt.Deployment;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime;
using ElveLin.Interfaces.Fdt2;
namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal class FileSystemSetupManifestReaderFdt2 : ISetupManifestReaderFdt2
    {
        private readonly String _setupManifestRoot;
        private AsyncResult? _readSetupManifestsResult;

        public FileSystemSetupManifestReaderFdt2()
        {
            _setupManifestRoot = String.Empty;
        }

        public FileSystemSetupManifestReaderFdt2(String setupManifestRoot)
        {
            _setupManifestRoot = setupManifestRoot;
        }

        #region ISetupManifestReader Member

        /// <summary>
        /// Starts no work and does not invoke the callback. A second Begin replaces the stored
        /// result, so passing the earlier result to End throws.
        /// </summary>
        public IAsyncResult BeginReadSetupManifests(AsyncCallback? callback, ProgressCallback? progress, object? context)
        {
            _readSetupManifestsResult = new AsyncResult(callback, context);
            return _readSetupManifestsResult;
        }

        public ReadOnlyCollection<DtmSetupInfoFdt2> EndReadSetupManifests(IAsyncResult asyncResult)
        {
            if (!ReferenceEquals(asyncResult, this._readSetupManifestsResult)) throw new FdtInvalidReferenceException();

            List<DtmSetupInfoFdt2> dtmSetupInfos = new List<DtmSetupInfoFdt2>();

            // The parameterless constructor leaves the root empty, so the result is an empty list
            // without touching the disk.
            if (String.IsNullOrEmpty(_setupManifestRoot))
            {
                return new ReadOnlyCollection<DtmSetupInfoFdt2>(dtmSetupInfos);
            }

            DirectoryInfo directoryInfo = new DirectoryInfo(_setupManifestRoot);

            List<String> manifestFilenames = new List<String>();
            _recursiveFilenameRead(manifestFilenames, directoryInfo);

            foreach (String setupManifestFileName in manifestFilenames)
            {
                // Null results mark skipped files and are left out.
                DtmSetupInfoFdt2? info = _getInfo(setupManifestFileName);
                if (info != null) dtmSetupInfos.Add(info);
            }

            return new ReadOnlyCollection<DtmSetupInfoFdt2>(dtmSetupInfos);
        }

        public IDtmInstallerFdt2 CreateInstaller(SetupManifest setupManifest)
        {
            return new DtmInstallerFdt2() { Manifest = setupManifest };
        }

        #endregion ISetupManifestReader Member

        private static void _recursiveFilenameRead(ICollection<String> nameCollector, DirectoryInfo tree)
        {
            foreach (FileInfo file in tree.GetFiles("*.setup"))
            {
                nameCollector.Add(file.FullName);
            }
            foreach (DirectoryInfo subDir in tree.GetDirectories())
            {
                _recursiveFilenameRead(nameCollector, subDir);
            }
        }

        /// <summary>
        /// Returns null on IOException while reading or SerializationException while parsing. Other
        /// exceptions, such as UnauthorizedAccessException, reach the caller.
        /// </summary>
        private static DtmSetupInfoFdt2? _getInfo(String path)
        {
            String content;
            try
            {
                content = File.ReadAllText(path);
            }
            catch (IOException)
            {
                return null;
            }

            try
            {
                SetupManifest manifest = (SetupManifest)DataContractHelper.Deserialize<SetupManifest>(content);
                if (manifest != null)
                {
                    _updateUri(path, manifest);
                    return new DtmSetupInfoFdt2(manifest, null);
                }
            }
            catch (SerializationException)
            {
            }

            return null;
        }

        /// <summary>
        /// Example: file C:\Setup\V\x.setup with SetupUrl "bin\setup.exe" becomes
        /// C:\Setup\V\bin\setup.exe. Absolute URIs are left as they are.
        /// </summary>
        private static void _updateUri(String path, SetupManifest manifest)
        {
            Uri uri = manifest.SetupUrl;
            if (!uri.IsAbsoluteUri)
            {
                String directoryName = Path.GetDirectoryName(path);
                if (!String.IsNullOrEmpty(directoryName))
                {
                    String combinedPath = Path.Combine(directoryName, uri.OriginalString);
                    manifest.SetupUrl = new Uri(combinedPath);
                }
            }
        }
    }
}
