using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using Fdt.Deployment;
using MelmeNix.DtmRuntime.Fdt3.Registration;

namespace MelmeNix.Runtime.Utilities.Fdt3
{
    /// <summary>
    /// Where FDT 3 DTMs and protocols are deployed: the DTMs and protocols installed on the machine, and the DTM
    /// manifests of the frame's own manifest folder. A DTM lies in a folder of its own with its manifest (*.dtm); its
    /// web user interfaces lie in the folder's "GUI" sub folder.
    /// </summary>
    internal static class DeploymentAndRegistryFdt3
    {
        /// <summary>The folder of the FDT 3 DTMs installed on the machine.</summary>
        public static readonly string FDT_DTMs = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "FDT", "FDT3", "DTMs");

        /// <summary>The folder of the FDT 3 protocols installed on the machine.</summary>
        public static readonly string FDT_Protocols = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "FDT", "FDT3", "Protocols");

        private const string DtmManifestPattern = "*.dtm";
        private const string ProtocolManifestPattern = "*.ptm";
        private const string GuiFolderName = "GUI";

        /// <summary>
        /// The DTM manifests of the installed DTMs and, when <paramref name="loadDtmClrManifest"/> is set, of the frame's
        /// manifest folder (searched with all sub folders; a folder that does not exist is skipped).
        /// </summary>
        public static string[] GetDtmManifestFileNames(IBaseAspects aspects, bool loadDtmClrManifest)
        {
            var folders = new List<string> { FDT_DTMs };
            if (loadDtmClrManifest)
            {
                folders.Add(new LocalDeploymentAndRegistryFdt3(aspects).LocalManifestRoot);
            }

            var fileNames = new List<string>();
            foreach (var folder in folders)
            {
                var directory = new DirectoryInfo(folder);
                if (!directory.Exists)
                {
                    continue;
                }

                foreach (var file in directory.GetFiles(DtmManifestPattern, SearchOption.AllDirectories))
                {
                    if (!fileNames.Contains(file.FullName))
                    {
                        fileNames.Add(file.FullName);
                    }
                }
            }

            return fileNames.ToArray();
        }

        /// <summary>
        /// The manifests (*.ptm) of the installed protocols; a manifest that cannot be read is left out.
        /// </summary>
        public static ReadOnlyCollection<ProtocolManifest> GetProtocolManifests(IBaseAspects aspects)
        {
            var manifests = new List<ProtocolManifest>();
            var directory = new DirectoryInfo(FDT_Protocols);
            if (directory.Exists)
            {
                foreach (var file in directory.GetFiles(ProtocolManifestPattern))
                {
                    try
                    {
                        manifests.Add(DataContractHelper.Deserialize<ProtocolManifest>(File.ReadAllText(file.FullName)));
                    }
                    catch (Exception exception)
                    {
                        aspects.EventLoggingAspect?.LogEvent(new LogEvent { Type = LogEventTypeEnum.Error, Message = exception.Message });
                    }
                }
            }

            return manifests.AsReadOnly();
        }

        /// <summary>A DTM manifest file relative to the folder of the installed DTMs (other files as they are).</summary>
        public static string DtmFilePathToRelative(string dtmFile)
        {
            var root = FDT_DTMs.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return dtmFile != null && dtmFile.StartsWith(root, StringComparison.OrdinalIgnoreCase) ? dtmFile.Substring(root.Length) : dtmFile;
        }

        /// <summary>The root folder of a DTM given by its root path.</summary>
        public static string GetDtmRootFolder(string dtmRootPath)
        {
            return Path.GetFullPath(dtmRootPath);
        }

        /// <summary>The folder of a DTM's user interfaces.</summary>
        public static string GetDtmGuiFolder(string dtmRootFolder)
        {
            return Path.Combine(dtmRootFolder, GuiFolderName);
        }

        /// <summary>The file of an assembly whose path is an absolute file path.</summary>
        public static string GetAssemblyPath(AssemblyInfo assemblyInfo, IBaseAspects aspects)
        {
            return AddDllExtension(Path.Combine(assemblyInfo.Path.LocalPath, assemblyInfo.Name));
        }

        /// <summary>The file of a protocol's assembly whose path is relative to the folder of the installed protocols.</summary>
        public static string GetProtocolAssemblyFile(ProtocolManifest protocolManifest)
        {
            var assemblyInfo = protocolManifest.AssemblyInfo;
            var folder = assemblyInfo.Path != null ? Path.Combine(FDT_Protocols, assemblyInfo.Path.OriginalString) : FDT_Protocols;
            return AddDllExtension(Path.Combine(folder, assemblyInfo.Name));
        }

        private static string AddDllExtension(string file)
        {
            return string.Compare(Path.GetExtension(file), ".dll", true, CultureInfo.InvariantCulture) == 0 ? file : file + ".dll";
        }
    }
}
