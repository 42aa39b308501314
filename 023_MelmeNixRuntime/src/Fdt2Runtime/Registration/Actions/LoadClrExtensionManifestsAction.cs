/*
 * Reads the CLR extension manifests registered in the folder that local deployment and registry
 * settings name. If that folder does not exist, the built-in manifests come from
 * CreateDefaultClrExtensionManifestsAction. Otherwise each top-level file ending in
 * ".ClrExtension.manifest" is read and deserialized, and a file that fails is logged and skipped,
 * so one bad file does not drop the others. An existing folder with no matching files yields an
 * empty collection, not the defaults.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using Fdt.ClrExtension;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.Registration.Actions
{
    /// <summary>
    /// This is an action which is responsible for reading the FDT2 CLR extension manifests.
    /// If the manifest folder is missing, the default manifests are created.
    /// </summary>
    internal class LoadClrExtensionManifestsAction : BaseAspects
    {
        internal LoadClrExtensionManifestsAction(BaseAspects baseAspects)
            : base(baseAspects)
        { }

        /// <summary>
        /// Only a missing folder selects the defaults; an existing but empty folder returns
        /// nothing.
        /// </summary>
        internal ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            var directoryInfo = GetClrExtensionRegistractionDirectory();
            if (directoryInfo.Exists == false)
            {
                return GetDefaultManifests();
            }

            return LoadManifests(directoryInfo);
        }

        /// <summary>
        /// The folder path comes from the local deployment and registry settings, and the full path
        /// searched is logged before returning.
        /// </summary>
        private DirectoryInfo GetClrExtensionRegistractionDirectory()
        {
            var localDeploymentAndRegistry = new LocalDeploymentAndRegistry(this);
            var registraionDirectory = localDeploymentAndRegistry.ClrExtensionManifestFolder;

            var directoryInfo = new DirectoryInfo(registraionDirectory);

            var message = string.Format(RuntimeFrameResources.FdtRegistryReaderGetClrExtensionManifestsSearchingIn, directoryInfo.FullName);
            LogEvent(LogEventTypeEnum.fdtInfo, message);

            return directoryInfo;
        }

        private ReadOnlyCollection<ClrExtensionManifest> LoadManifests(DirectoryInfo directoryInfo)
        {
            var list = new List<ClrExtensionManifest>();

            // The pattern is matched in this folder only, without subfolders, so manifests must
            // sit directly in the folder.
            var files = directoryInfo.GetFiles("*.ClrExtension.manifest");
            foreach (var fileInfo in files)
            {
                LoadManifest(fileInfo, list);
            }

            return list.AsReadOnly();
        }

        /// <summary>
        /// A manifest is added to the shared list only when reading and deserializing succeed; a
        /// failure is logged twice, as the exception message and as an info event naming the file.
        /// </summary>
        private void LoadManifest(FileInfo fileInfo, List<ClrExtensionManifest> manifests)
        {
            try
            {
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetClrExtensionManifestsReadingFile, fileInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);

                var manifest = ReadManifest(fileInfo);
                manifests.Add(manifest);
            }
            catch (Exception exception)
            {
                //Catch all program exceptions.
                //Maybe one of the files is corrupted
                //but we do not want to disable all the other manifest files.
                LogEvent(LogEventTypeEnum.exception, exception.Message);

                var info = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtRegistryReaderGetClrExtensionManifestsCouldNotDeserializeClrExtensionManifest, fileInfo.FullName);
                LogEvent(LogEventTypeEnum.fdtInfo, info, exception);
            }
        }

        private ClrExtensionManifest ReadManifest(FileInfo fileInfo)
        {
            // The whole file is read as text and deserialized as a data-contract
            // ClrExtensionManifest; the reader is closed on return or on exception.
            using (var reader = new StreamReader(fileInfo.FullName))
            {
                var xmlManifest = reader.ReadToEnd();
                var manifest = DataContractHelper.Deserialize<ClrExtensionManifest>(xmlManifest);
                return manifest;
            }
        }

        /// <summary>
        /// Passes this object's aspects to the creating action, which builds the manifests fresh on
        /// each call.
        /// </summary>
        private ReadOnlyCollection<ClrExtensionManifest> GetDefaultManifests()
        {
            var createManifests = new CreateDefaultClrExtensionManifestsAction(this);
            return createManifests.GetClrExtensionManifests();
        }
    }
}
