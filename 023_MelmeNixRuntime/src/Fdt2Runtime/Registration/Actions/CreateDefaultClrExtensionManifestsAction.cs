/*
 * Builds the built-in CLR extension manifests used when none are registered on disk. It returns
 * two manifests that differ only in target platform: Any and ClrExtension4. Both name the same
 * proxy assembly and class, locate the assembly in the directory of the executing assembly, and
 * list CLR 2.0 and 4.0 as targets.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Reflection;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;

namespace MelmeNix.Runtime.Fdt2Runtime.Registration.Actions
{
    internal class CreateDefaultClrExtensionManifestsAction : BaseAspects
    {
        /// <summary>
        /// Together with the token below and the directory from GetCurrentAssemblyPath, this name
        /// identifies the proxy assembly in each manifest.
        /// </summary>
        private const string ProxyAssemblyName = "Fdt.ClrExtension.Clr2Proxy";

        private const string PublicKeyToken = "d5d301e209f42d16";
        private const string ProxyClassName = "Fdt.ClrExtension.Common.Proxy.ClrExtensionProxy";

        internal CreateDefaultClrExtensionManifestsAction(BaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        internal ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            // Each call builds new manifest objects, so callers may change them without affecting
            // later results.
            var fdt21OutProcessManifest = CreateManifest(TargetPlatform.Any);
            var outProcessManifest = CreateManifest(TargetPlatform.ClrExtension4);
            var list = new List<ClrExtensionManifest> { fdt21OutProcessManifest, outProcessManifest };
            return list.AsReadOnly();
        }

        private ClrExtensionManifest CreateManifest(TargetPlatform targetPlatform)
        {
            var manifest = new ClrExtensionManifest
            {
                ProxyAssembly = CreateAssemblyInfo(),
                ProxyClassName = ProxyClassName,
                TargetCLRVersions = CreateClrVersions2And4(),
                TargetPlatformSupport = targetPlatform
            };

            return manifest;
        }

        /// <summary>
        /// A new list is built on each call, so a manifest and its assembly info never share one
        /// list instance.
        /// </summary>
        private FdtList<TargetCLR> CreateClrVersions2And4()
        {
            var clr20 = CreateTargetClrVersion("2.0");
            var clr40 = CreateTargetClrVersion("4.0");

            var list = new FdtList<TargetCLR> { clr20, clr40 };
            return list;
        }

        /// <summary>
        /// The string is parsed as a version; for example "2.0" gives major 2 and minor 0.
        /// </summary>
        private TargetCLR CreateTargetClrVersion(string versionString)
        {
            var clr20 = new Version(versionString);
            return new TargetCLR(clr20);
        }

        private AssemblyInfo CreateAssemblyInfo()
        {
            var info = new AssemblyInfo
            {
                Name = ProxyAssemblyName,
                PublicKeyToken = PublicKeyToken,
                SupportedCLRVersions = CreateClrVersions2And4(),
                SupportedTargetPlatform = TargetPlatform.ClrExtension2,
                SupportedHardwarePlattform = HardwarePlatform.x86,
                Path = GetCurrentAssemblyPath()   
            };

            return info;
        }

        /// <summary>
        /// Returns the directory that holds the executing assembly's file, not the file itself, as
        /// an absolute Uri.
        /// </summary>
        private Uri GetCurrentAssemblyPath()
        {
            var location = Assembly.GetExecutingAssembly().Location;
            var directory = Path.GetDirectoryName(location);
            var uri = new Uri(directory);
            return uri;
        }
    }
}
