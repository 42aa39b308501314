namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    using System;
    using System.Data;
    using System.Linq;
    using MelmeNix.DtmRuntime.Fdt3.Registration;
    using MelmeNix.DtmRuntime.Registration;
    using MelmeNix.Runtime;

    /// <summary>
    /// Implements the ICatalogVerifier interface.
    /// </summary>
    internal class CatalogVerifierFdt3 : BaseAspectsFdt3, ICatalogVerifier
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CatalogVerifierFdt3"/> class.
        /// </summary>
        /// <param name="baseAspects">The <see cref="BaseAspects"/>.</param>
        public CatalogVerifierFdt3(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        /// <summary>
        /// Check, if the FDT catalog must be updated.
        /// </summary>
        /// <param name="catalogDataset">FDT catalog dataset.</param>
        /// <returns>Returns true, if the FDT catalog must be recreated.</returns>
        public bool IsDtmChanged(DTMCatalogDataset catalogDataset)
        {
            // Only the catalog row for FDT major version 3 is consulted; rows for other FDT
            // generations are ignored here.
            DTMCatalogDataset.DTMModificationFlagRow catalogUpdateInfoRow = catalogDataset.DTMModificationFlag.FirstOrDefault(row => row.FdtMajorVersion == 3);

            if (catalogUpdateInfoRow == null)
            {
                // With no FDT 3 update record the catalog has never been built for this
                // generation, so a rebuild is requested.
                return true;
            }

            try
            {
                var current = IocContainer.Resolve<IFdtRegistryReaderFdt3>(true)
                    .ReadDtmModificationDateTime();
                DateTime last;
                if (!DateTime.TryParse(catalogUpdateInfoRow.LastUpdateTag, out last))
                {
                    // An unparsable stored tag cannot be compared, so it is treated as stale and
                    // forces a rebuild.
                    return true;
                }

                // Do not delete the next line!
                // Tests have shown that ToUniversalTime() is necessary on all systems
                // to get the correct behavior of the next DateTime.Compare(...) 
                // expression.
                last = last.ToUniversalTime();

                // Strictly later only: an equal modification time means nothing changed and no
                // rebuild is needed.
                return DateTime.Compare(current, last) > 0;
            }
            catch (StrongTypingException)
            {
                // A null column in the typed dataset row throws this exception, which is handled
                // like a missing record.
                return true;
            }
            catch (DtmRegistryException)
            {
                // If the registry cannot be read, the existing catalog is kept rather than
                // rebuilt.
                return false;
            }
        }
    }
}
