using Fdt.ClrExtension;
using MelmeNix.DtmRuntime.Fdt3.Registration.Actions;
using MelmeNix.Runtime;
using System.Collections.ObjectModel;

namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    /// <summary>
    /// Implements the ICrlExtensionManifestReaderFdt3 interface.
    /// </summary>
    internal class ClrExtensionManifestReaderFdt3
        : BaseAspectsFdt3, IClrExtensionManifestReaderFdt3
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ClrExtensionManifestReaderFdt3"/> class.
        /// </summary>
        /// <param name="baseAspects">The <see cref="BaseAspects"/>.</param>
        public ClrExtensionManifestReaderFdt3(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        /// <summary>
        /// Gets all clr extension manifests installed on the system.
        /// </summary>
        /// <returns>Returns all clr extension manifests installed on the system.</returns>
        public ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            // A new action is created on every call, so the manifests are reloaded each time
            // instead of being cached.
            var action = new LoadClrExtensionManifestsAction(this);
            return action.GetClrExtensionManifests();
        }
    }
}
