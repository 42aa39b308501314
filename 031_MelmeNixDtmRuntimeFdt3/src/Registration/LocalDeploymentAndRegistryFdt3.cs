/*
 * Computes the local manifest root folder once from the settings, made absolute against the
 * application root, and derives the CLR extension manifest folder from it.
 */
using System.IO;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Registration 
{
    sealed class LocalDeploymentAndRegistryFdt3 
        : BaseAspectsFdt3 
    {
        private string localManifestRoot = null;
        
        internal LocalDeploymentAndRegistryFdt3(MelmeNix.Runtime.IBaseAspects aspectsProvider)
            : base(aspectsProvider) 
        {
        }

        public string ClrExtensionManifestFolder
        {
            // Example: a root of "D:\App\Manifests" gives "D:\App\Manifests\ExtensionClr".
            get { return Path.Combine(LocalManifestRoot, "ExtensionClr"); }
        }
        
        public string LocalManifestRoot
        {
            get
            {
                // The root is computed on first access and cached, so setting changes made later
                // are not seen by this instance.
                if (localManifestRoot == null)
                {
                    localManifestRoot = initManifestRoot();
                }
                return localManifestRoot;
            }
        }

        private string initManifestRoot()
        {
             // The ManifestFolder value is used when the setting is absent; a relative value is
             // resolved against the application root.
             return PathService.ToAbsolute(base.Settings.GetSetting<string>(
                                                MelmeNix.Runtime.Utilities.SchemaDefinitions.ManifestFolderKey,
                                                MelmeNix.Runtime.Utilities.SchemaDefinitions.ManifestFolder),
                                                BaseFolder.AppRoot);
        }
    }
}
