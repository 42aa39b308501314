using System;
using System.Collections.ObjectModel;
using MelmeNix.Runtime.Exceptions;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Transformers;

// PRQA S 1411 FILE #2 # This file contains interfaces that are unfortunately polluted by "User interface elements" that are not needed here
namespace MelmeNix.Runtime.Fdt2Runtime.Registration
{
    internal interface IFdtRegistryReader // PRQA S 3218 # Shall be internal
    {
        /// <summary>
        /// Manifest files found in the registry.
        /// </summary>
        String[] GetDtmManifestFileNames();
#if OLDER_COPY // the older FDT 2 runtime's DTM and CLR extension manifest readers: 030 reads those manifests
        IDtmManifestReader ReadDtmManifest(String manifestFile);
#endif
        /// <summary>
        /// Last change time of the registry; useful for cache checks.
        /// </summary>
        DateTime ReadDtmModificationDateTime();
#if OLDER_COPY // the older FDT 2 runtime's DTM and CLR extension manifest readers: 030 reads those manifests
        /// <summary>
        /// Imports the CLR extensions' manifests.<para/>
        /// Being imported, the concerning manifests are marked as inactive.
        /// </summary>
        /// <returns><see cref="ClrExtensionManifest"/> </returns>
        ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests();
#endif
        /// <summary>
        /// Transformer manifests.
        /// </summary>
        ReadOnlyCollection<TransformerManifest> GetTransformerManifests();
        /// <summary>
        /// Protocol manifests.
        /// </summary>
        ReadOnlyCollection<ProtocolManifest> GetProtocolManifests();
    }
}
