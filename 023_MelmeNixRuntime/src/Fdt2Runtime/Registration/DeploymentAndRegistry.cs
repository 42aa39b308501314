#region Using Directives

using System;
using System.Globalization;
using System.IO;
using System.Reflection;

using Fdt;
using Fdt.Deployment;

using MelmeNix.Runtime.Resources;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime.Registration {
    /// <summary>
    ///   DeploymentAndRegistry
    /// </summary>
    internal static class DeploymentAndRegistry {
        /// <summary>
        ///   Search pattern for DTM manifest files, e.g. '*.dtm.manifest'
        /// </summary>
        public const string DtmManifestPattern = "*.dtm.manifest";

        /// <summary>
        /// Search pattern for CLR extension manifest files, used in the same way as the other
        /// manifest patterns.
        /// </summary>
        public const string ClrExtensionManifestPattern = "*.ClrExtension.manifest";

        /// <summary>
        ///   Search pattern for transformer manifest files, e.g. '*.transformer.manifest'
        /// </summary>
        public const string TransformerManifestPattern = "*.transformer.manifest";

        /// <summary>
        /// The protocol manifest pattern
        /// </summary>
        public const string ProtocolManifestPattern = "*.protocol.manifest";

        /// <summary>
        ///   The registration path for DTMs below the common application data folder (base), e.g. %ProgramData%\FDT\DTMs
        /// </summary>
        private const string DtmRegistrationSubPath = "FDT\\DTMs";

        /// <summary>
        ///   The registration path for Transformers below the common application data folder (base), e.g. %ProgramData%\FDT\Protocols
        /// </summary>
        private const string TransformerRegistrationSubPath = "FDT\\Protocols";

        /// <summary>
        ///   Contains name of cached full qualified registration path for DTMs.
        /// </summary>
        private static string _cachedRegistrationPath = string.Empty;

        /// <summary>
        ///   Contains name of cached full qualified registration path for transformers.
        /// </summary>
        private static string _cachedTransformerRegistrationPath = string.Empty;

        /// <summary>
        ///   Get's DTMRegistrationPath
        /// </summary>
        /// <value>The DTM registration path.</value>
        public static string DtmRegistrationPath {
            get {
                // The path is computed on first use and then cached. An empty cache means it has
                // not been computed yet, and the lazy set is not synchronised, though concurrent
                // callers compute the same value.
                if (string.IsNullOrEmpty(_cachedRegistrationPath)) {
                    string commonApplicationDataFolder = Environment.GetFolderPath(
                        Environment.SpecialFolder.CommonApplicationData);
                    _cachedRegistrationPath = Path.Combine(commonApplicationDataFolder, DtmRegistrationSubPath);
                }
                return _cachedRegistrationPath;
            }
        }

        /// <summary>
        ///   Get's TransformerRegistrationPath
        /// </summary>
        /// <value>The transformer registration path.</value>
        public static string TransformerRegistrationPath {
            get {
                if (string.IsNullOrEmpty(_cachedTransformerRegistrationPath)) {
                    string commonApplicationDataFolder = Environment.GetFolderPath(
                        Environment.SpecialFolder.CommonApplicationData);
                    // For example, with a common application data folder of C:\ProgramData, this
                    // gives C:\ProgramData\FDT\Protocols.
                    _cachedTransformerRegistrationPath = Path.Combine(commonApplicationDataFolder,
                                                                      TransformerRegistrationSubPath.Replace('\\', Path.DirectorySeparatorChar));
                }
                return _cachedTransformerRegistrationPath;
            }
        }

        /// <summary>
        /// Converts to assembly name.
        /// </summary>
        /// <param name="assemblyInfo">The assembly information.</param>
        /// <returns></returns>
        public static AssemblyName ConvertToAssemblyName(AssemblyInfo assemblyInfo) {
            AssemblyName assemblyName = new AssemblyName(assemblyInfo.Name) {
                CodeBase = assemblyInfo.Path.ToString()
            };
            // A missing token leaves the name unsigned, and an odd-length or non-hex token throws
            // from GetBytes.
            if (!string.IsNullOrEmpty(assemblyInfo.PublicKeyToken)) {
                assemblyName.SetPublicKeyToken(GetBytes(assemblyInfo.PublicKeyToken));
            }
            assemblyName.Version = assemblyInfo.Version;

            return assemblyName;
        }

        /// <summary>
        /// Convert a hex string to a byte array
        /// </summary>
        private static byte[] GetBytes(string byteData) {
            int byteDataLen = byteData.Length;
            // Each byte needs exactly two hex digits, so an odd length cannot be parsed.
            if (byteDataLen % 2 != 0) {
                throw new FormatException(RuntimeFrameResources.FormatExceptionInvalidBytaDataLength);
            }
            int count = byteDataLen / 2;
            byte[] data = new byte[count];

            int i = 0;
            int j = 0;
            while (i < count) {
                // Two characters are read per byte; for example "0aff" gives the bytes 0x0A and
                // 0xFF. HexNumber does not accept a "0x" prefix.
                if (!byte.TryParse(byteData.Substring(j, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture,
                    out data[i])) {
                    throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidByteHexString,
                                                "byteData");
                }
                i++;
                j += 2;
            }
            return data;
        }
    }
}
