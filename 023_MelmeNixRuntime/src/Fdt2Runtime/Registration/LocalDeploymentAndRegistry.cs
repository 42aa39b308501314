#region Using Directives

using System.IO;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime.Registration {
    /// <summary>
    ///   LocalDeploymentAndRegistry
    /// </summary>
    internal sealed class LocalDeploymentAndRegistry : BaseAspects {
        /// <summary>
        ///   Folder of the CLR extension manifests, relative to the local manifest root.
        /// </summary>
        private const string ClrExtensionManifestFolderRelative = "ClrExtension";

        /// <summary>
        ///   Initializes a new instance of the <see cref="LocalDeploymentAndRegistry" /> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        internal LocalDeploymentAndRegistry(BaseAspects baseAspects) : base(baseAspects) {
        }

        /// <summary>
        ///   Gets the CLR extension manifest folder.
        /// </summary>
        /// <value>The CLR extension manifest folder.</value>
        public string ClrExtensionManifestFolder {
            get {
                // The folder is recomputed on every call, so a change to LocalManifestRoot takes
                // effect at once.
                string localManifestRoot = Settings.LocalManifestRoot;
                // Path.Combine returns the second part unchanged when it is rooted, but this part
                // is a fixed relative name, so the root always applies.
                string clrManifestFolder = Path.Combine(localManifestRoot, ClrExtensionManifestFolderRelative);
                return clrManifestFolder;
            }
        }
    }
}
