/*
 * Finds the local manifest root from a setting (default "FDT20") made absolute against the
 * all-users profile folder, and caches it. The CLR extension manifest folder is a resource-named
 * subfolder of that root.
 */
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using System.IO;
using ElveLin.Interfaces.Fdt2;
namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal sealed class LocalDeploymentAndRegistry : BaseAspectsFdt2
    {
        private string _localManifestRoot;
        internal LocalDeploymentAndRegistry(IBaseAspects provider) : base(provider)
        {
        }

        public string ClrExtensionManifestFolder => Path.Combine(LocalManifestRoot, Resources.DtmRuntimeFdt2Resources.ClrExtensionManifestFolder);
        /// <summary>
        /// The setting is read on first access only; later changes to it are not seen by this
        /// instance.
        /// </summary>
        public string LocalManifestRoot => _localManifestRoot ?? (_localManifestRoot = ReadDeploymentMapping());

        private string ReadDeploymentMapping()
        {
            return PathService.ToAbsolute(Settings.GetSetting(DeploymentAndRegistryFdt2.SettingsKeyLocalMachineFolder, "FDT20"), BaseFolder.AllUsersProfile);
        }
    }
}
