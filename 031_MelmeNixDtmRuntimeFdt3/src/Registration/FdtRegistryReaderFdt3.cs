/*
 * Serves FDT3 registry data: the list of DTM manifest file names, a new manifest reader per
 * manifest path, the protocol manifests, and the latest write time found under the DTM deployment
 * folder. The reader passes itself as the aspects provider to the deployment helpers and to each
 * manifest reader it creates.
 */
using Fdt.ClrExtension;
using Fdt.Deployment;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;
using System;
using System.Collections.ObjectModel;
using System.IO;

namespace MelmeNix.DtmRuntime.Fdt3.Registration 
{
    class FdtRegistryReaderFdt3: BaseAspectsFdt3, IFdtRegistryReaderFdt3 
    {
        public FdtRegistryReaderFdt3(MelmeNix.Runtime.IBaseAspects aspectsProvider)
            : base(aspectsProvider) 
        {
        }

        string[] IFdtRegistryReaderFdt3.GetDtmManifestFileNames() 
        {
            // The setting defaults to true when it is absent.
            bool loadDtmClrManifest = base.Settings.GetSetting(MelmeNix.Runtime.Utilities.SchemaDefinitions.LoadDtmClrManifestKey, true);
            return DeploymentAndRegistryFdt3.GetDtmManifestFileNames(this, loadDtmClrManifest);
        }

        IDtmManifestReaderFdt3 IFdtRegistryReaderFdt3.ReadDtmManifest(string dtmPath) 
        {
            // Each call creates a new reader, so its cached manifest and builder are not shared
            // between calls.
            return new DtmManifestReaderFdt3(this, dtmPath);
        }

        DateTime IFdtRegistryReaderFdt3.ReadDtmModificationDateTime() 
        {
            // DateTime.MinValue is returned when the deployment folder does not exist.
            DateTime res = DateTime.MinValue;
            DirectoryInfo fdtFolder = new DirectoryInfo(DeploymentAndRegistryFdt3.FDT_DTMs);
            if(fdtFolder.Exists)
            {
                res = sub(fdtFolder, res);
                // The latest time is converted to UTC before it is returned.
                res = res.ToUniversalTime();
            }
            return res;
        }

        ReadOnlyCollection<ProtocolManifest> IFdtRegistryReaderFdt3.GetProtocolManifests() 
        {
            return DeploymentAndRegistryFdt3.GetProtocolManifests(this);
        }

        /// <summary>
        /// Returns the latest of the passed time and the write times of this folder, its files and,
        /// recursively, its subfolders. Example: passed MinValue, folder at 10:00, a file at 11:00
        /// and a subfolder file at 12:00 gives 12:00.
        /// </summary>
        private static DateTime sub(DirectoryInfo dirInfo, DateTime lastModificationTime)
        {
            if (lastModificationTime < dirInfo.LastWriteTime)
            {
                lastModificationTime = dirInfo.LastWriteTime;
            }
            foreach (FileInfo fileInfo in dirInfo.GetFiles())
            {
                if (lastModificationTime < fileInfo.LastWriteTime)
                {
                    lastModificationTime = fileInfo.LastWriteTime;
                }
            }
            foreach (DirectoryInfo subDirInfo in dirInfo.GetDirectories())
            {
                lastModificationTime = sub(subDirInfo, lastModificationTime);
            }

            return lastModificationTime;
        }
    }
}
