namespace MelmeNix.Runtime.FdtVersioning
{
    using MelmeNix.DtmRuntime;
    using System.Diagnostics.CodeAnalysis;

    [SuppressMessage("Reliability", "CA2000:Objekte verwerfen, bevor Bereich verloren geht", Justification = "Dies wird im Erfolgsfall übernommen, sonst entsprechend entsorgt.")]
    internal class DtmRuntimeCatalogNullObject : IDtmRuntimeCatalog, ICatalogVerifier
    {
        public DtmRuntimeCatalogNullObject()
        {
        }

        ICatalogBuilder IDtmRuntimeCatalog.CreateCatalogBuilder(IBaseAspects diagAspects)
        {
            // Callers receive null and must handle a missing builder.
            return null;
        }

        bool ICatalogVerifier.IsDtmChanged(DTMCatalogDataset dataset)
        {
            return false;
        }
    }
}
