using System;
using System.Data;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Data;

namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    /// <summary>
    /// Keeps the custom attributes of a catalog entry (a DTM or a device type) in its row of the catalog data set
    /// (column CustomAttributes); they are saved with the catalog.
    /// </summary>
    internal sealed class CustomAttributesInteractor : DatabaseInteractor
    {
        private const string ColumnName = "CustomAttributes";
        private readonly DataRow row;

        public CustomAttributesInteractor(IDataInfoProvider helper, DataRow row)
            : base(helper, null)
        {
            if (row == null)
            {
                throw new ArgumentNullException("row");
            }

            this.row = row;
        }

        protected override void DisposeInternal()
        {
        }

        protected override void LoadData(out byte[] data)
        {
            data = new byte[0];
        }

        protected override void SaveData(byte[] data)
        {
        }

        protected override void LoadData(out string data)
        {
            data = row.IsNull(ColumnName) ? string.Empty : (string)row[ColumnName];
        }

        protected override void SaveData(string data)
        {
            row[ColumnName] = data;
        }

        protected override byte[] Serialize()
        {
            return new byte[0];
        }

        protected override void Deserialize(byte[] data)
        {
        }
    }
}
