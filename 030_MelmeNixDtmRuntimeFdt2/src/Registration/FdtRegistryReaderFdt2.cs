/*
 * Finds FDT2 registration content on disk and wraps it for the runtime. It lists .dtm manifest
 * paths under the registration folder and an optional extra folder from settings, and hands each
 * path to a new DtmManifestReaderFdt2. It also finds the newest write time in the registration
 * tree and deserializes .ptm protocol manifests from the transformer folder. The interface members
 * are implemented explicitly, so callers reach them only through IFdtRegistryReaderFdt2. The class
 * keeps no state between calls.
 */
using System;
using System.Globalization;
using System.IO;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using Fdt.Deployment;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;
using MelmeNix.DtmRuntime.Fdt2.Registration;
using MelmeNix.Runtime.Utilities;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.DtmRuntime.Interfaces;
using ElveLin.Interfaces.Fdt2;
namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal class FdtRegistryReaderFdt2 : BaseAspectsFdt2, IFdtRegistryReaderFdt2
    {
        public FdtRegistryReaderFdt2(IBaseAspects provider)
            : base(provider)
        {
            return;
        }

        #region IFDTRegistryReaderFDT2Member

        /// <summary>
        /// Searches the registration path first, then the configured extra folder. Missing folders
        /// are logged and skipped. If one folder lies inside the other, its files appear twice in
        /// the result.
        /// </summary>
        String[] IFdtRegistryReaderFdt2.GetDtmManifestFileNames()
        {
            List<String> dtmFileNames = new List<string>();
            String path = DeploymentAndRegistryFdt2.DtmRegistrationPath;

            List<DirectoryInfo> directories = new List<DirectoryInfo>();

            directories.Add(new DirectoryInfo(path));

            //if a setup manifest folder is configured, search it as well
            String setupmanifestFolder = Settings.GetSetting(DllSettingConstants.AdditionalFdt2DtmPath, (string)null);
            if (!String.IsNullOrEmpty(setupmanifestFolder))
            {
                directories.Add(new DirectoryInfo(setupmanifestFolder));
            }
            foreach (DirectoryInfo directory in directories)
            {

                String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtRegistryReaderGetDtmManifestFileNamesSearchingIn, directory.FullName);
                LogEvent(LogEventTypeEnum.Debug, message);

                if (directory.Exists)
                {

                    // Searches all subfolders, unlike the single-level .ptm search below.
                    FileInfo[] manifestFiles = directory.GetFiles("*.dtm", SearchOption.AllDirectories);

                    foreach (FileInfo manifestFile in manifestFiles)
                    {

                        message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtRegistryReaderGetDtmManifestFileNamesAddingFile, manifestFile.Name);
                        LogEvent(LogEventTypeEnum.Debug, message);

                        //Convert Registration Data
                        dtmFileNames.Add(manifestFile.FullName);

                    }

                }

            }
            return dtmFileNames.ToArray();
        }

        /// <summary>
        /// Only stores the file name, so file errors show up at the reader's first query, not here.
        /// This instance is the reader's aspects provider.
        /// </summary>
        IDtmManifestReaderFdt2 IFdtRegistryReaderFdt2.ReadDtmManifest(String filename)
        {
            return new DtmManifestReaderFdt2(this, filename);
        }

        /// <summary>
        /// Returns DateTime.MinValue unchanged when the folder is missing. Otherwise it returns the
        /// newest local LastWriteTime in the tree, converted to UTC.
        /// </summary>
        DateTime IFdtRegistryReaderFdt2.ReadDtmModificationDateTime()
        {
            DateTime ctmModificationDate = DateTime.MinValue;
            String dirName = DeploymentAndRegistryFdt2.DtmRegistrationPath;
            DirectoryInfo directoryTree = new DirectoryInfo(dirName);
            #region Read CTMs

            if (directoryTree.Exists)
            {
                ctmModificationDate = _ReadCtmModificationDate(directoryTree, ctmModificationDate);
                ctmModificationDate = ctmModificationDate.ToUniversalTime();
            }
            #endregion Read CTMs
            return ctmModificationDate;
        }

        ReadOnlyCollection<ProtocolManifest> IFdtRegistryReaderFdt2.GetProtocolManifests()
        {
            List<ProtocolManifest> protocolManifests = new List<ProtocolManifest>();
            DirectoryInfo directory = new DirectoryInfo(DeploymentAndRegistryFdt2.TransformerRegistrationPath);

            String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtRegistryReaderGetProtocolManifestsSearchingIn, directory.FullName);

            LogEvent(LogEventTypeEnum.Debug, message);

            if (directory.Exists)
            {
                // Only the top level of the transformer folder is searched.
                FileInfo[] manifestFiles = directory.GetFiles("*.ptm");
                foreach (FileInfo manifestFile in manifestFiles)
                {

                    message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtRegistryReaderGetProtocolManifestsReadingFile, manifestFile.Name);

                    LogEvent(LogEventTypeEnum.Debug, message);

                    //Convert Registration Data
                    try
                    {
                        using (var stream = new StreamReader(manifestFile.FullName))
                        {
                            ProtocolManifest manifest = (ProtocolManifest)DataContractHelper.Deserialize<ProtocolManifest>(stream.ReadToEnd());
                            protocolManifests.Add(manifest);
                        }
                    }
                    catch (Exception eAny)
                    {
                        LogEvent(LogEventTypeEnum.Error, eAny.Message);
                        message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtRegistryReaderGetProtocolManifestsCouldNotDeserializeProtocolManifest, manifestFile.FullName);
                        LogEvent(LogEventTypeEnum.Debug, message, eAny);
                    }
                }
            }
            return protocolManifests.AsReadOnly();
        }

        #endregion IFDTRegistryReaderFDT2Member

        /// <summary>
        /// Depth-first running maximum that counts each folder's own write time as well as its
        /// files. Example: root 10:00, file 10:05, subfolder file 11:00 gives 11:00.
        /// </summary>
        private static DateTime _ReadCtmModificationDate(DirectoryInfo directory, DateTime contractionDate)
        {
            //Check the modification date of the directory
            if (contractionDate < directory.LastWriteTime)
            {
                contractionDate = directory.LastWriteTime;
            }
            foreach (FileInfo file in directory.GetFiles())
            {
                //Check the modification date of the ctm file
                if (contractionDate < file.LastWriteTime)
                {
                    contractionDate = file.LastWriteTime;
                }
            }
            foreach (DirectoryInfo subDirectory in directory.GetDirectories())
            {
                //Step down in the folder structure
                contractionDate = _ReadCtmModificationDate(subDirectory, contractionDate);
            }
            return contractionDate;
        }
    }
}
