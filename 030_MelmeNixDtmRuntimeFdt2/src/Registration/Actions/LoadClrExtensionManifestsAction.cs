/*
 * Loads the CLR extension manifests used for registration, preferring manifest files on disk over
 * built-in defaults. GetClrExtensionManifests gets the manifest folder from the local deployment
 * settings. If that folder exists, every .exm file in it is read as XML and deserialized through a
 * data-contract helper. If it does not exist, the default Win32 and X64 manifests from
 * CreateDefaultClrExtensionManifestsAction are returned. A file that fails to read or deserialize
 * is logged and skipped, so one bad file does not stop the rest, and debug messages record the
 * folder searched and each file read.
 */
#region Using Directives

using Fdt.ClrExtension;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;

#endregion

namespace MelmeNix.DtmRuntime.Fdt2.Registration.Actions
{
    internal class LoadClrExtensionManifestsAction
           : BaseAspectsFdt2
    {
        #region Constructors

        internal LoadClrExtensionManifestsAction(IBaseAspects aAspects)
               : base(aAspects)
        {

        }

        #endregion //Constructors

        internal ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            DirectoryInfo dir = GetClrExtensionManifestFolder();
            // Only a missing folder leads to the defaults. An existing folder with no .exm files,
            // or with only broken ones, returns an empty collection.
            if (dir.Exists)
            {
                return GetCLRExtensionManifestsAvailable(dir);
            }
            //Default case, if no CLR Extension Manifest files are available.
            return GetDefaultClrExtensionManifests();
        }

        #region Private Methods

        private DirectoryInfo GetClrExtensionManifestFolder()
        {
            // A new LocalDeploymentAndRegistry is created on each call with this object passed in,
            // and its ClrExtensionManifestFolder gives the folder path.
            LocalDeploymentAndRegistry laDeployment =
                   new LocalDeploymentAndRegistry(this);
            DirectoryInfo dirFile = new DirectoryInfo
                                       (laDeployment.ClrExtensionManifestFolder);
            string logMessage = string.Format(
                          DtmRuntimeFdt2Resources.FdtRegistryReaderGetClrExtensionManifestsSearchingIn,
                          dirFile.FullName);
            this.LogEvent(LogEventTypeEnum.DebugMessage, logMessage);
            return dirFile;
        }

        private ReadOnlyCollection<ClrExtensionManifest> GetCLRExtensionManifestsAvailable(DirectoryInfo adirFile)
        {
            List<ClrExtensionManifest> returnValue = new List<ClrExtensionManifest>();

            // Files are handled in the order GetFiles returns them, and every manifest read
            // successfully is appended to the shared list, so the result follows that order.
            foreach (FileInfo extFile in adirFile.GetFiles("*.exm"))
            {
                DeserializeClrExtensionManifest(extFile, returnValue);
            }
            return returnValue.AsReadOnly();
        }

        private void DeserializeClrExtensionManifest(
               FileInfo extFile,
               List<ClrExtensionManifest> manifests)
        {
            // The try covers logging, reading and deserializing. Add runs only after
            // deserialization succeeds, so a failing file adds nothing to the list.
            try
            {
                //Reading is logged
                string logMessage =
                       string.Format(CultureInfo.InvariantCulture,
                                     DtmRuntimeFdt2Resources.FdtRegistryReaderGetClrExtensionManifestsReadingFile,
                                     extFile.Name);
                this.LogEvent(LogEventTypeEnum.DebugMessage, logMessage);

                //Read the manifest from the xml file
                ClrExtensionManifest manifest = DeserializeExtensionManifest(extFile);
                //Add read item to return value
                manifests.Add(manifest);
            } catch (Exception ex)
            {
                // Two entries are logged for each failure: the exception message as an error, then
                // a debug message naming the full file path with the exception attached.
                this.LogEvent(LogEventTypeEnum.Error, ex.Message);
                string msg = string.Format(CultureInfo.InvariantCulture,
                                           DtmRuntimeFdt2Resources.FdtRegistryReaderGetClrExtensionManifestsCouldNotDeserializeClrExtensionManifest,
                                           extFile.FullName);
                this.LogEvent(LogEventTypeEnum.DebugMessage, msg, ex);
            }
        }

        private ClrExtensionManifest DeserializeExtensionManifest(FileInfo aExtFile)
        {
            // The using block closes the file even when deserialization throws, and that exception
            // still reaches the catch in DeserializeClrExtensionManifest.
            using (StreamReader strReader = new StreamReader(aExtFile.FullName))
            {
                string xml = strReader.ReadToEnd();
                ClrExtensionManifest returnValue =
                       DataContractHelper.Deserialize<ClrExtensionManifest>(xml);
                return returnValue;
            }
        }

        private ReadOnlyCollection<ClrExtensionManifest> GetDefaultClrExtensionManifests()
        {
            // Passing this hands the current aspects to the defaults action, which returns the
            // Win32 manifest followed by the X64 one.
            CreateDefaultClrExtensionManifestsAction action =
                   new CreateDefaultClrExtensionManifestsAction(this);
            return action.GetClrExtensionManifests();
        }

        #endregion //Private Methods
    }
}
