using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using System;
using System.Linq;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// Class provides the functionality to determine if the Catalog stored in the management data is adequate for the FDT 2.0 interfaces.
    /// </summary>
    internal class CatalogVerifierFdt2 : BaseAspectsFdt2, ICatalogVerifier
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CatalogVerifierFdt2"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects object.</param>
        public CatalogVerifierFdt2( IBaseAspects baseAspects )
            : base( baseAspects )
        {
        }

        /// <summary>
        /// Determines whether the specified DTM and the FDT 2.0 registration information are out of sync.
        /// </summary>
        /// <param name="catalog">The <see cref="DTMCatalogDataset" /> object.</param>
        /// <returns>
        ///   <see langword="true" /> if the DTM information has changed, <see langword="false" /> otherwise.
        /// </returns>
        public bool IsDtmChanged( DTMCatalogDataset catalog )
        {
            // Only the flag row for FDT major version 2 counts; with no such row the catalogue was
            // never synchronised for FDT 2.0, so it is treated as changed.
            DTMCatalogDataset.DTMModificationFlagRow flagRow = catalog.DTMModificationFlag.FirstOrDefault( row => row.FdtMajorVersion == 2 );

            if( flagRow == null )
            {
                return true;
            }

            try
            {
                DateTime modificationDateTime = base.IocContainer.Resolve<IFdtRegistryReaderFdt2>( true ).ReadDtmModificationDateTime();

                // An unparsable update tag cannot be compared, so a rebuild is forced rather than
                // trusting stale data.
                if( !DateTime.TryParse( flagRow.LastUpdateTag, out DateTime lastUpdate ) )
                {
                    return true;
                }

                // The parsed tag is brought to UTC before it is compared with the registry
                // modification time.
                lastUpdate = lastUpdate.ToUniversalTime();

                // Only a registry time strictly later than the last update counts as a change;
                // equal times mean in sync.
                return DateTime.Compare( modificationDateTime, lastUpdate ) > 0;
            }
            catch( System.Data.StrongTypingException )
            {
                // A DBNull column in the flag row raises this, and missing data is treated as
                // needing a refresh.
                return true;
            }
            catch( DtmRegistryException )
            {
                // When the registry cannot be read there is nothing newer to compare against, so
                // the catalogue is kept.
                return false;
            }
        }
    }
}
