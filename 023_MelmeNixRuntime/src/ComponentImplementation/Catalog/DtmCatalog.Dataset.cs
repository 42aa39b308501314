using System.Linq;
using MelmeNix.DtmRuntime;

namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    internal partial class DtmCatalog
    {
        /// <summary>
        /// Starts with an empty catalog data set and the FDT version runtimes' catalogs on it (one per version
        /// slot; disabled or missing versions give null objects). The version catalogs that answer the FDT 2/3
        /// catalog queries are the ones implementing <see cref="IDtmCatalogFdt2"/>/<see cref="IDtmCatalogFdt3"/>.
        /// </summary>
        private void InitializeDataset()
        {
            m_OemFdtDataSet = new DTMCatalogDataset();

            var factories = base.IocContainer.Resolve<IDtmRuntimeFactories>(true);
            m_DtmCatalogList = factories.CreateRuntimeCatalogs(this, this, m_OemFdtDataSet);
            m_DtmCatalogFdt2 = m_DtmCatalogList.OfType<IDtmCatalogFdt2>().FirstOrDefault();
            m_DtmCatalogFdt3 = m_DtmCatalogList.OfType<IDtmCatalogFdt3>().FirstOrDefault();
        }
    }
}
