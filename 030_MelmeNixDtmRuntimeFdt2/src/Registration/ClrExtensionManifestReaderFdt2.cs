using System.Collections.ObjectModel;
using MelmeNix.DtmRuntime.Fdt2.Registration.Actions;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using Fdt.ClrExtension;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// Implementation of Metadata registration of FDT2  CLR extensions
    /// </summary>
    internal class ClrExtensionManifestReaderFdt2 : BaseAspectsFdt2, IClrExtensionManifestReaderFdt2
    {
        /// <summary>
        /// Intializes a new instance of the <see cref="ClrExtensionManifestReaderFdt2"/> class
        /// </summary>
        /// <param name="baseAspects">The base aspects object</param>
        public ClrExtensionManifestReaderFdt2( IBaseAspects baseAspects )
                : base( baseAspects )
        {
        }

        /// <summary>
        /// Retrieve FDT2 ClrExtension metadata from the local system.
        /// </summary>
        /// <returns>A list of ClrExtensionManifest</returns>
        /// <exception cref="Registration.DtmRegistryException">Unable to open Fdt2 Registry key </exception>
        public ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            // The action does the registry and file work; this reader only passes itself in as the
            // base aspects and returns its result.
            LoadClrExtensionManifestsAction action = new LoadClrExtensionManifestsAction( this );
            return action.GetClrExtensionManifests();
        }
    }
}
