/*
 * Builds the fallback CLR extension manifests, one for the Win32 platform and one for X64, in that
 * order. GetClrExtensionManifests is the entry point. Each manifest is put together by private
 * helpers that supply a proxy assembly description, a fixed proxy class name and a list of
 * supported CLR versions. The helpers keep no state, so every call builds new objects. The proxy
 * assembly path is read from the running assembly's folder each time a manifest is built.
 */
#region Using Directives

using Fdt;
using Fdt.ClrExtension;
using Fdt.Datatypes;
using Fdt.Deployment;
using MelmeNix.Runtime;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Reflection;

#endregion

namespace MelmeNix.DtmRuntime.Fdt2.Registration.Actions
{
    internal class CreateDefaultClrExtensionManifestsAction
           : BaseAspectsFdt2
    {
        #region Constructors

        internal CreateDefaultClrExtensionManifestsAction(IBaseAspects aAspects)
               : base(aAspects)
        {

        }

        #endregion //Constructors

        /// <summary>
        /// The two manifests differ only in TargetPlatformSupport. The read-only wrapper stops
        /// callers from adding or removing entries.
        /// </summary>
        internal ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            ClrExtensionManifest win32Manifest =
                   CreateDefaultCLRExtensionManifest(TargetPlatform.Win32);
            ClrExtensionManifest x64Manifest =
                   CreateDefaultCLRExtensionManifest(TargetPlatform.X64);
            ReadOnlyCollection<ClrExtensionManifest> returnValue =
                   (new List<ClrExtensionManifest>() { win32Manifest, x64Manifest }).AsReadOnly();
            return returnValue;
        }

        #region Private Methods

        /// <summary>
        /// Only TargetPlatformSupport depends on the argument. The proxy assembly description
        /// inside is built the same way for both platforms, and its SupportedTargetPlatform is
        /// always X64.
        /// </summary>
        private ClrExtensionManifest CreateDefaultCLRExtensionManifest(
               TargetPlatform aTargetPlatform)
        {
            ClrExtensionManifest cem =
                   new ClrExtensionManifest
                      {
                          ProxyAssembly = CreateDefaultClrDatatypesAssemblyInfo(),
                          // Set proxy class name
                          ProxyClassName =
                              "FdtDataTypesExtension.FdtDataTypesExtensionRegistration",

                          // Set supported CLR-Versions:
                          TargetCLRVersions = CreateDefaultTargetCLRs(),

                          // Set the target platfom support flag
                          TargetPlatformSupport = aTargetPlatform
                      };
            return cem;
        }

        /// <summary>
        /// Create a list of CLR-verisons working with the data types extension:
        /// </summary>
        private FdtList<TargetCLR> CreateDefaultTargetCLRs()
        {
            // Each call creates a new list, so a manifest's TargetCLRVersions and its proxy
            // assembly's SupportedCLRVersions are separate list instances with equal content.
            TargetCLR tc20 = CreateDefaultTargetClrVersion("2.0.50727.0");
            FdtList<TargetCLR> returnValue = new FdtList<TargetCLR>();
            returnValue.Add(tc20);
            return returnValue;
        }

        private TargetCLR CreateDefaultTargetClrVersion(string aClrVersion)
        {
            // The Version constructor throws unless the string holds two to four dot-separated
            // numbers. The literal passed in parses to major 2, minor 0, build 50727, revision 0.
            return new TargetCLR(new Version(aClrVersion));
        }

        private AssemblyInfo CreateDefaultClrDatatypesAssemblyInfo()
        {
            AssemblyInfo returnValue = new AssemblyInfo();
            returnValue.Name = "FdtDataTypesExtension";
            returnValue.PublicKeyToken = "38a18c3d14b90bfa";

            returnValue.SupportedCLRVersions = CreateDefaultTargetCLRs();

            returnValue.SupportedTargetPlatform = TargetPlatform.X64;
            returnValue.SupportedHardwarePlattform = HardwarePlatform.Both;

            returnValue.Path = CreateDataTypesAssemblyPath();
            return returnValue;
        }

        private Uri CreateDataTypesAssemblyPath()
        {
            // Only the directory part of the executing assembly's location is kept, so the
            // resulting Uri points at a folder rather than at the assembly file itself.
            string encContainerDirectory =
                    Path.GetDirectoryName(
                          Assembly.GetExecutingAssembly().Location
                    );
            return new Uri(encContainerDirectory);
        }

        #endregion //Private Methods
    }
}
