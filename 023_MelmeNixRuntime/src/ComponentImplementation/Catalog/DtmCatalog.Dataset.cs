namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    internal partial class DtmCatalog
    {
        /// <summary>Starts with an empty catalog data set.</summary>
        private void InitializeDataset()
        {
            m_OemFdtDataSet = new DTMCatalogDataset();
        }
    }
}
