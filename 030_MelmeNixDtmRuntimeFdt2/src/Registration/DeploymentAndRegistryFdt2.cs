using Fdt.Deployment;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using System;
using System.Globalization;
using System.IO;
using System.Reflection;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// A class to provide different access to the deployments
    /// </summary>
    internal static class DeploymentAndRegistryFdt2
    {
        /// <summary>
        /// Setting of the folder of the machine's FDT 2 deployment (the CLR extension manifests); relative to the
        /// application data of all users.
        /// </summary>
        internal const string SettingsKeyLocalMachineFolder = "configuration/appSettings/directorypaths/add[@key = \"Fdt2LocalMachineFolder\"]";

        /// <summary>
        ///   Get path for DTM catalog
        /// </summary>
        static public string DtmRegistrationPath
        {
            get
            {
                // Computed lazily and cached; the path sits under the machine-wide common
                // application data folder.
                if (string.IsNullOrEmpty (_dtmRegistrationPath))
                {
                    _dtmRegistrationPath = System.IO.Path.Combine (System.Environment.GetFolderPath (Environment.SpecialFolder.CommonApplicationData),
                        "ExampleVendor", "OEMRuntime", "DTMCatalog");
                }
                return _dtmRegistrationPath;
            }
        }

        /// <summary>
        /// Get the path for the registry from all transformers
        /// </summary>
        static public string TransformerRegistrationPath
        {
            get
            {
                if (string.IsNullOrEmpty (_transformerRegistrationPath))
                {
                    _transformerRegistrationPath = System.IO.Path.Combine (System.Environment.GetFolderPath (Environment.SpecialFolder.CommonApplicationData),
                        "ExampleVendor", "OEMRuntime", "Transformers");
                }
                return _transformerRegistrationPath;
            }
        }

        #region Public helper methods

        /// <summary>
        /// Converts the specified FDT2 assembly information to the CLR AssemblyName type
        /// </summary>
        /// <param name="assemblyInfo">The FDT2 assembly information.</param>
        /// <returns>The CLR AssemblyName.</returns>
        static public AssemblyName ConvertToAssemblyName (Fdt.Deployment.AssemblyInfo assemblyInfo)
        {
            // CodeBase carries the file location so the assembly can be loaded from its path.
            AssemblyName assemblyName = new AssemblyName (assemblyInfo.Name)
            {
                CodeBase = assemblyInfo.Path.ToString ()
            };

            // according to documentation a null for the public key should work
            if (!string.IsNullOrEmpty (assemblyInfo.PublicKeyToken))
            {
                assemblyName.SetPublicKeyToken (GetBytesFromString (assemblyInfo.PublicKeyToken));
            }
            // Version is applied after the token; a null version leaves it unset.
            assemblyName.Version = assemblyInfo.Version;
            return assemblyName;
        }
        #endregion

        #region helper methods

        /// <summary>
        ///   Convert Hexadecimal string to byte/binary data
        /// </summary>
        /// <param name="text"> Hexadecimal string which should be converted</param>
        /// <returns>Binary representation of hexadecimal value</returns>
        private static byte[] GetBytesFromString (string text)
        {
            // Two hex digits give one byte, so an odd length is rejected before parsing.
            int length = text.Length;
            if ((length%2) != 0)
            {
                throw new FormatException (DtmRuntimeFdt2Resources.FormatExceptionInvalidBytaDataLength);
            }
            int numOfBytes = (length/2);
            var bytes = new byte[numOfBytes];
            int iOut = 0;
            int iIn;
            // iIn advances by two per output byte; for example "0aFF" gives bytes 0x0A and 0xFF.
            for (iIn = 0; iOut < numOfBytes; ++iOut)
            {
                // TryParse with HexNumber accepts either letter case; a pair that is not hex
                // throws ArgumentException.
                if (
                    !byte.TryParse (text.Substring (iIn, 2),
                        NumberStyles.HexNumber,
                        CultureInfo.InvariantCulture,
                        out bytes [iOut]))
                {
                    throw new ArgumentException (
                        DtmRuntimeFdt2Resources.ArgumentExceptionInvalidByteHexString,
                        "text");
                }
                iIn += 2;
            }
            return bytes;
        }
        #endregion

        #region private fields

        private static string _dtmRegistrationPath = string.Empty;
        private static string _transformerRegistrationPath = string.Empty;

        #endregion
    }
}
