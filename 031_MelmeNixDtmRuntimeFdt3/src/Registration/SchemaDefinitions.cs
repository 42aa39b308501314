namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Settings of the FDT 3 runtime's deployment (XPaths into the runtime frame's configuration: appSettings/settings/add key/value, as DllSettingConstants) and their defaults.
    /// </summary>
    internal static class SchemaDefinitions
    {
        /// <summary>
        /// The frame's own manifest folder: it holds the CLR extension manifests (in "ExtensionClr") and DTM manifests
        /// of DTMs deployed with the frame.
        /// </summary>
        public const string ManifestFolderKey = "configuration/appSettings/settings/add[@key = \"LocalManifestRoot\"]";

        /// <summary>The manifest folder when the setting names none, relative to the application.</summary>
        public const string ManifestFolder = "Fdt3Manifests";

        /// <summary>Whether the DTM manifests of the frame's manifest folder are read besides the installed DTMs'.</summary>
        public const string LoadDtmClrManifestKey = "configuration/appSettings/settings/add[@key = \"Fdt3LoadDtmClrManifest\"]";
    }
}
