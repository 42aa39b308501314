using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.FrameComponent.Utilities;
using Fdt.Transformers;
#if OLDER_COPY
using MelmeNix.Runtime.Fdt2Runtime.Registration.Actions;
#endif
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.Registration
{
    /// <summary>
    /// Collect the DTM Manifests from the FDT registry.
    /// </summary>
    internal class FdtRegistryReader : BaseAspects, IFdtRegistryReader
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="baseAspects">Base aspects.</param>
        public FdtRegistryReader(BaseAspects baseAspects) : base(baseAspects)
        {
        }

        #region IFdtRegistryReader Members

        /// <summary>
        /// Get the file names of each DTM manifest.
        /// </summary>
        /// <returns>Array of DTM manifest file names.</returns>
        string[] IFdtRegistryReader.GetDtmManifestFileNames()
        {
            List<string> dtmManifestFileList = new List<string>();
            string dtmRegistrationPath = DeploymentAndRegistry.DtmRegistrationPath;
            List<DirectoryInfo> directoryInfoList = new List<DirectoryInfo>()
                                                        {
                                                            new DirectoryInfo(dtmRegistrationPath)
                                                        };
            // An optional second search root comes from the app setting "AdditionalFdt2DtmPath".
            // When the setting is null or empty, only the registration path is searched.
            string additionalFdt2DtmPath = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"AdditionalFdt2DtmPath\"]", null);
            if (!string.IsNullOrEmpty(additionalFdt2DtmPath))
            {
                directoryInfoList.Add(new DirectoryInfo(additionalFdt2DtmPath));
            }

            foreach (DirectoryInfo dtmRegistrationInfo in directoryInfoList)
            {
                string localized = string.Format(CultureInfo.InvariantCulture,
                                                 RuntimeFrameResources.FdtRegistryReaderGetDtmManifestFileNamesSearchingIn, dtmRegistrationInfo.FullName);
                LogEvent(LogEventTypeEnum.fdtInfo, localized);
                // A root that does not exist is skipped silently after the log line, so a missing
                // folder gives an empty result rather than an error.
                if (dtmRegistrationInfo.Exists)
                {
                    // Subfolders are searched recursively. If the additional path lies inside the
                    // registration path, a manifest can be listed twice, because no duplicates are
                    // removed.
                    FileInfo[] files = dtmRegistrationInfo.GetFiles("*.dtm.manifest", SearchOption.AllDirectories);
                    foreach (FileInfo file in files)
                    {
                        localized = string.Format(CultureInfo.InvariantCulture,
                                                  RuntimeFrameResources.FdtRegistryReaderGetDtmManifestFileNamesAddingFile, file.Name);
                        LogEvent(LogEventTypeEnum.fdtInfo, localized);
                        dtmManifestFileList.Add(file.FullName);
                    }
                }
            }

            return dtmManifestFileList.ToArray();
        }

#if OLDER_COPY // the older FDT 2 runtime's DTM and CLR extension manifest readers: 030 reads those manifests
        /// <summary>
        /// Read the DTM manifest. Note that caller must Dispose the returned value when done.
        /// </summary>
        /// <param name="manifestFile">DTM manifest file to read.</param>
        /// <returns>DtmManifestReader object.</returns>
        IDtmManifestReader IFdtRegistryReader.ReadDtmManifest(string manifestFile)
        {
            // Ownership passes to the caller, who must Dispose the reader to release the info
            // builder it may load.
            var dtmManifestReader = new DtmManifestReader(this, manifestFile);
            return dtmManifestReader;
        }
#endif

        /// <summary>
        /// Read the DTM modification date. If there are no DTMs then return DateTime.MinValue.
        /// </summary>
        /// <returns>Latest modification time of the DTM registration folder in UTC.</returns>
        DateTime IFdtRegistryReader.ReadDtmModificationDateTime()
        {
            DateTime lastWriteTime = DateTime.MinValue;

            // Use DirectoryInfo object to get LastWriteTimeUtc to only look at Application Folder for C:\Program Files\FDT2\DtmRegistry.
            string dtmRegistrationPath = DeploymentAndRegistry.DtmRegistrationPath;
            DirectoryInfo dtmDirectoryInfo = new DirectoryInfo(dtmRegistrationPath);
            if (dtmDirectoryInfo.Exists)
            {
                // The newest time is taken over the folder itself, every file and every subfolder
                // at any depth, so adding or deleting a manifest or touching a file changes the
                // result. For example, if the folder shows 09:00 and one file 10:30, the result is
                // 10:30 local time.
                lastWriteTime = GetLastWriteTimeFromDirectoryInfo(dtmDirectoryInfo, lastWriteTime);
                // GetLastWriteTimeFromDirectoryInfo compares local times, and the result is
                // converted to UTC only once at the end. MinValue is only returned when the folder
                // does not exist.
                lastWriteTime = lastWriteTime.ToUniversalTime();
            }
            else
            {// No DTM manifests.
            }

            return lastWriteTime;
        }

#if OLDER_COPY // the older FDT 2 runtime's DTM and CLR extension manifest readers: 030 reads those manifests
        /// <summary>
        /// Get the CLR Extension Manifests from the FDT registry.
        /// </summary>
        /// <returns>Collection of ClrExtension manifests.</returns>
        ReadOnlyCollection<ClrExtensionManifest> IFdtRegistryReader.GetClrExtensionManifests()
        {
            LoadClrExtensionManifestsAction action = new LoadClrExtensionManifestsAction(this);
            return action.GetClrExtensionManifests();
        }
#endif

        /// <summary>
        /// Get the transformer manifests from the FDT registry.
        /// </summary>
        /// <returns>Collection of transformer manifests.</returns>
        ReadOnlyCollection<TransformerManifest> IFdtRegistryReader.GetTransformerManifests()
        {
            List<TransformerManifest> transformerManifestList = new List<TransformerManifest>();
            string transformerRegistrationPath = DeploymentAndRegistry.TransformerRegistrationPath;
            DirectoryInfo directoryInfo = new DirectoryInfo(transformerRegistrationPath);
            string localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetTransformerManifestsSearchingIn, directoryInfo.FullName);
            LogEvent(LogEventTypeEnum.fdtInfo, localized);
            if (directoryInfo.Exists)
            {
                // Only the top level of the folder is searched, unlike the recursive DTM manifest
                // search.
                FileInfo[] files = directoryInfo.GetFiles("*.transformer.manifest");
                foreach (FileInfo file in files)
                {
                    localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetTransformerManifestsReadingFile, file.Name);
                    LogEvent(LogEventTypeEnum.fdtInfo, localized);
                    // A manifest that cannot be read or parsed is logged and skipped, so one bad
                    // file does not stop the others from loading.
                    try
                    {
                        using (StreamReader streamReader = new StreamReader(file.FullName))
                        {
                            string manifestString = streamReader.ReadToEnd();
                            TransformerManifest transformerManifest = DataContractHelper.Deserialize<TransformerManifest>(manifestString);
                            transformerManifestList.Add(transformerManifest);
                        }
                    }
                    catch (Exception e)
                    {
                        LogEvent(LogEventTypeEnum.exception, e.Message);
                        localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetTransformerManifestsCouldNotDeserializeTransformerManifest, file.FullName);
                        LogEvent(LogEventTypeEnum.fdtInfo, localized, e);
                    }
                }
            }

            return new ReadOnlyCollection<TransformerManifest>(transformerManifestList);
        }

        /// <summary>
        /// Get the protocol manifests from the FDT registry.
        /// </summary>
        /// <returns>Collection of protocol manifests.</returns>
        ReadOnlyCollection<ProtocolManifest> IFdtRegistryReader.GetProtocolManifests()
        {
            List<ProtocolManifest> protocolManifestList = new List<ProtocolManifest>();
            // Protocol manifests are read from the same registration folder as transformer
            // manifests and are told apart only by their file suffix.
            string transformerRegistrationPath = DeploymentAndRegistry.TransformerRegistrationPath;
            DirectoryInfo directoryInfo = new DirectoryInfo(transformerRegistrationPath);
            string localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetProtocolManifestsSearchingIn, directoryInfo.FullName);
            LogEvent(LogEventTypeEnum.fdtInfo, localized);
            if (directoryInfo.Exists)
            {
                FileInfo[] files = directoryInfo.GetFiles("*.protocol.manifest");
                foreach (FileInfo file in files)
                {
                    localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetProtocolManifestsReadingFile, file.Name);
                    LogEvent(LogEventTypeEnum.fdtInfo, localized);
                    try
                    {
                        using (StreamReader streamReader = new StreamReader(file.FullName))
                        {
                            string manifestString = streamReader.ReadToEnd();
                            ProtocolManifest protocolManifest = DataContractHelper.Deserialize<ProtocolManifest>(manifestString);
                            protocolManifestList.Add(protocolManifest);
                        }
                    }
                    catch (Exception e)
                    {
                        LogEvent(LogEventTypeEnum.exception, e.Message);
                        localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetProtocolManifestsCouldNotDeserializeProtocolManifest, file.FullName);
                        LogEvent(LogEventTypeEnum.fdtInfo, localized, e);
                    }
                }
            }

            return new ReadOnlyCollection<ProtocolManifest>(protocolManifestList);
        }
        #endregion

        #region Private Members

        /// <summary>
        /// Gets the last write time from directory information.
        /// </summary>
        /// <param name="directoryInfo">The directory information.</param>
        /// <param name="lastWriteTime">The last write time.</param>
        /// <returns>The last write time for DirectoryInfo and its subdirectories.</returns>
        private static DateTime GetLastWriteTimeFromDirectoryInfo(DirectoryInfo directoryInfo, DateTime lastWriteTime)
        {
            if (lastWriteTime < directoryInfo.LastWriteTime)
            {// DirectoryInfo is later.
                lastWriteTime = directoryInfo.LastWriteTime;
            }

            FileInfo[] fileInfos = directoryInfo.GetFiles();
            foreach (FileInfo fileInfo in fileInfos)
            {
                if (lastWriteTime < fileInfo.LastWriteTime)
                {// File is later.
                    lastWriteTime = fileInfo.LastWriteTime;
                }
            }

            DirectoryInfo[] directoryInfos = directoryInfo.GetDirectories();
            foreach (DirectoryInfo info in directoryInfos)
            {
                // Recursion follows every subfolder. An unreadable folder throws out of the whole
                // scan, because no exception is caught here.
                lastWriteTime = GetLastWriteTimeFromDirectoryInfo(info, lastWriteTime);
            }
            return lastWriteTime;
        }
        #endregion
    }
}
