/*
 * Finds DTM setup packages by recursively scanning a folder for "*.fdtm" files and deserializing
 * each one as a DtmPackageManifest. The begin call only creates and stores an async result; the
 * scan runs synchronously inside the end call, which accepts only that stored result. Files that
 * cannot be read because of an IOException, or that fail deserialization, are skipped, not
 * reported. CreateInstaller wraps a manifest in a new installer object.
 */
using Fdt;
using Fdt.Deployment;
using Fdt.ClrExtension;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Runtime.Serialization;

namespace MelmeNix.DtmRuntime.Fdt3.Registration 
{
    class FileSystemSetupManifestReaderFdt3 : ISetupManifestReaderFdt3 
    {
        private readonly string setupFolder;
        /// <summary>
        /// Holds the result of the latest begin call; EndReadSetupManifests compares its argument
        /// against this reference.
        /// </summary>
        private MelmeNix.Runtime.Utilities.AsyncResult setupAbortResult;

        public FileSystemSetupManifestReaderFdt3() 
        {
            setupFolder = string.Empty;
        }

        public FileSystemSetupManifestReaderFdt3(string dtmSetupFolder) 
        {
            setupFolder = dtmSetupFolder;
        }

        public IAsyncResult BeginReadSetupManifests(AsyncCallback callback, ProgressCallback progressCallback, object state) 
        {
            // A second begin call replaces the stored result, so ending the earlier one then
            // throws FdtInvalidReferenceException.
            setupAbortResult = new MelmeNix.Runtime.Utilities.AsyncResult(callback, state);
            return setupAbortResult;
        }

        public ReadOnlyCollection<DtmSetupInfoFdt3> EndReadSetupManifests(IAsyncResult asyncResult) 
        {
            if (asyncResult != setupAbortResult)
                throw new FdtInvalidReferenceException();

            var setupItems = new List<DtmSetupInfoFdt3>();
            // A reader built with the parameterless constructor has an empty folder and always
            // returns an empty collection.
            if (string.IsNullOrEmpty(setupFolder)) 
            {
                return new ReadOnlyCollection<DtmSetupInfoFdt3>(setupItems);
            }

            var setupDirInfo = new DirectoryInfo(setupFolder);
            var setupFiles = new List<string>();

            // scaned to all subfolders
            ScanSetupFiles(setupFiles, setupDirInfo);

            foreach (string fullName in setupFiles) 
            {
                // validate setup info
                DtmSetupInfoFdt3 setupInfo = CheckSetupFile(fullName);
                if (setupInfo != null) 
                {
                    setupItems.Add(setupInfo);
                }
            }

            return new ReadOnlyCollection<DtmSetupInfoFdt3>(setupItems);
        }

        public IDtmInstallerFdt3 CreateInstaller(DtmPackageManifest manifest) 
        {
            var installer = new DtmInstallerFdt3 
            {
                Manifest = manifest
            };
            return installer;
        }

        private static void ScanSetupFiles(ICollection<string> setupFiles, DirectoryInfo dirInfo) 
        {
            // Only files directly in this folder match here; subfolders are reached through the
            // recursion below, depth-first.
            foreach (FileInfo fileInfo in dirInfo.GetFiles("*.fdtm")) 
            {
                setupFiles.Add(fileInfo.FullName);
            }
            foreach (DirectoryInfo subDirInfo in dirInfo.GetDirectories()) 
            {
                ScanSetupFiles(setupFiles, subDirInfo);
            }
        }

        /// <summary>
        /// Check setup file and create setup information
        /// </summary>
        /// <param name="fullName">setup file</param>
        private static DtmSetupInfoFdt3 CheckSetupFile(string fullName) 
        {
            // file may be locked
            string fileContent;
            try 
            {
                fileContent = File.ReadAllText(fullName);
            } 
            catch (IOException) 
            {
                // An unreadable file yields null, and EndReadSetupManifests leaves it out of the
                // result.
                return null;
            }

            // only DtmPackageManifest point are of interest
            try 
            {
                // Any exception other than an IOException while reading or a
                // SerializationException while deserializing propagates out of
                // EndReadSetupManifests.
                var dtmPackageManifest = DataContractHelper.Deserialize<DtmPackageManifest>(fileContent);
                if (dtmPackageManifest != null)
                {
                    var setupInfo = new DtmSetupInfoFdt3(dtmPackageManifest, null);
                    return setupInfo;
                }
            } 
            catch (SerializationException) {}
            // Reached when deserialization fails or yields null.
            return null;
        }
    }
}
