using System.Collections.ObjectModel;
using System.Drawing;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// This interface is an extension of Fdt.IDtmCatalog and Fdt.IDBRecord and has to be implemented by the Frame Application.
    /// A DTM catalog record which could get installed with a new DTM installation.
    /// </summary>
    /// <version>
    /// FDT-Version: 3.1 or later.
    /// </version>
    public interface IDtmCatalogRecord3 : System.IDisposable, IDTMCatalogRecord2, IDBRecord2
    {
        /// <summary>
        /// Saves an list of DTM catalog record bitmaps to the DTM database.
        /// The Frame has to store additional index information for every bitmap to identify a bitmap by Fdt.IDtmCatalogRecord.LoadBitmap(Int32).
        /// </summary>
        /// <param name="bitmaps">Bitmaps to store in base DTM catalog record.</param>
        void SaveBitmaps(ReadOnlyCollection<DtmCatalogBitmap> bitmaps);

        /// <summary>
        /// Clears all bitmaps in DTM database.
        /// </summary>
        void ClearAllBitmaps();

        /// <summary>
        /// Loads all bitmap identifications.
        /// </summary>
        /// <returns>A list of all bitmap identifications.</returns>
        new ReadOnlyCollection<FdtImageId> LoadBitmapInfo();

        /// <summary>
        /// Loads a bitmap.
        /// </summary>
        /// <param name="bitmapId">The identification of the bitmap.</param>
        /// <returns>The loaded bitmap.</returns>
        Bitmap LoadBitmap(FdtImageId bitmapId);
    }
}
