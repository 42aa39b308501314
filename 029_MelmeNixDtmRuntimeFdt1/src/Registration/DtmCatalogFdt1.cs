/*
 * Adapts an FDT1 DTM catalog. The constructor keeps the runtime catalog and the catalog dataset it
 * is given. The explicit IDtmRuntimeCatalog member then hands out a new DtmCatalogBuilderFdt1
 * bound to the caller's aspects, not to the aspects passed to the base constructor.
 */
using Fdt.Dtm;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    internal class DtmCatalogFdt1 : BaseAspectsFdt1, IDtmRuntimeCatalog, IDtmRuntimeCatalogFdt1
    {
        #region Private Attributes

        private readonly Runtime.IDTMCatalog _dtmCatalog;
        private Runtime.DTMCatalogDataset _database;

        #endregion


        #region Constructor

        public DtmCatalogFdt1(
            Runtime.IBaseAspects aspects,
            Runtime.IDTMCatalog dtmCatalog,
            Runtime.DTMCatalogDataset databaseReadAccess)
            : base(aspects)
        {
            _dtmCatalog = dtmCatalog;

            this.Database_Set(databaseReadAccess);
        }

        #endregion


        #region Private Methods

        private Runtime.DTMCatalogDataset Database
        {
            get
            {
                return this._database;
            }
        }


        private void Database_Set(Runtime.DTMCatalogDataset value)
        {
            this._database = value;
        }

        #endregion


        #region IRuntimeCatalog Members

        ICatalogBuilder IDtmRuntimeCatalog.CreateCatalogBuilder(Runtime.IBaseAspects aspects)
        {
            // Each call returns a fresh builder, and none is kept on this instance.
            return new DtmCatalogBuilderFdt1(aspects);
        }
        #endregion
    }
}
