using System.Linq;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// Provides runtime support to verify that a previously registered FDT 1.X
    /// DTM has been changed since the last registration process.
    /// </summary>
    internal class CatalogVerifierFdt1 : ICatalogVerifier
    {
        public CatalogVerifierFdt1()
        {
        }

        public bool IsDtmChanged(DTMCatalogDataset dtmCatalogDataset)
        {
            // Only the row for FDT major version 1 is relevant to this verifier.
            DTMCatalogDataset.DTMModificationFlagRow modificationFlagRow = dtmCatalogDataset.DTMModificationFlag
                .FirstOrDefault(aRow => aRow.FdtMajorVersion == 1);

            if (modificationFlagRow == null)
            {
                // Without a stored flag there is nothing to compare, so the DTM is treated as
                // changed and registered again.
                return true; // no hint used in registration implemented
            }

            // check the DTM registration in the FDT registry
            try
            {
                // Any difference from the tag saved at last registration means the DTM changed.
                return new RegistryReader().ReadDtmModificationFlag() != modificationFlagRow.LastUpdateTag;
            }
            catch (System.Data.StrongTypingException)
            {
                // A null column in the typed row throws StrongTypingException; this is treated as
                // changed too.
                return true; // Xml data corrupt
            }
        }
    }
}
