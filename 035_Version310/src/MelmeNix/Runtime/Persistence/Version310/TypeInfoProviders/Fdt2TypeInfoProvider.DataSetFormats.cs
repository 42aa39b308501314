using Fdt;
using Fdt.Dtm;

namespace MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders
{
    /// <summary>
    /// The data set formats of the FDT 2 type info (the member is called by HandleDeserialized but its body is
    /// not part of the sources).
    /// </summary>
    public partial class Fdt2TypeInfoProvider
    {
        /// <summary>
        /// Takes the used and the supported data set formats of the type info, as copies, so changes to the result
        /// do not reach the type info.
        /// </summary>
        private void HandleDataSetFormats()
        {
            DatasetFormats formats = this.Fdt2TypeInfo.DatasetFormats;
            this.CurrentDataSetFormat = formats?.Used == null ? null : new DatasetFormat(formats.Used.Id);
            var supported = new FdtList<DatasetFormat>();
            if (formats?.Supported != null)
            {
                foreach (DatasetFormat format in formats.Supported)
                {
                    if (format != null)
                    {
                        supported.Add(new DatasetFormat(format.Id));
                    }
                }
            }

            this.SupportedDataSetFormats = supported;
        }
    }
}
