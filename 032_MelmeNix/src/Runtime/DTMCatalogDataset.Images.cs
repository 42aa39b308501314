namespace MelmeNix.Runtime
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using MelmeNix.Runtime.Callbacks;

    /// <summary>
    /// The images of the catalog's device types: icons and bitmaps are kept beside the tables (the catalog record
    /// stores them apart from the data set XML). FDT 1.2 DTMs name their icon files instead.
    /// </summary>
    public partial class DTMCatalogDataset
    {
        private readonly Dictionary<FdtImageId, DTMCatalogIcon> icons = new Dictionary<FdtImageId, DTMCatalogIcon>();
        private readonly Dictionary<FdtImageId, Bitmap> bitmaps = new Dictionary<FdtImageId, Bitmap>();
        private readonly Dictionary<string, Icon> iconFiles = new Dictionary<string, Icon>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Keeps an icon of a device type (replacing one with the same id).</summary>
        public void StoreIcon(DTMCatalogIcon icon)
        {
            if (icon == null)
            {
                throw new ArgumentNullException("icon");
            }

            icons[new FdtImageId(icon.DeviceTypeId, icon.IconId)] = icon;
        }

        /// <summary>Keeps the icons read from the catalog record.</summary>
        public void StoreIcons(IEnumerable<DTMCatalogIcon> catalogIcons)
        {
            foreach (var icon in catalogIcons)
            {
                StoreIcon(icon);
            }
        }

        public ReadOnlyCollection<DTMCatalogIcon> GetStoredIcons()
        {
            return icons.Values.ToList().AsReadOnly();
        }

        /// <summary>The icon of a device type, or null.</summary>
        public Icon GetStoredIcon(Guid deviceTypeId, string iconId)
        {
            DTMCatalogIcon icon;
            return icons.TryGetValue(new FdtImageId(deviceTypeId, iconId), out icon) ? icon.Icon : null;
        }

        /// <summary>The icon of an FDT 1.2 device type from its file (cached); null when it cannot be read.</summary>
        public Icon LoadDeviceIconFromFile(string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                return null;
            }

            Icon icon;
            if (!iconFiles.TryGetValue(fileName, out icon))
            {
                icon = File.Exists(fileName) ? new Icon(fileName) : null;
                iconFiles[fileName] = icon;
            }

            return icon;
        }

        public void AddBitmap(FdtImageId id, Bitmap bitmap)
        {
            bitmaps[id] = bitmap;
        }

        /// <summary>The ids of the bitmaps the catalog record holds (their content is read on demand).</summary>
        public void SetBitmapInfo(IEnumerable<FdtImageId> bitmapIds)
        {
            foreach (var id in bitmapIds)
            {
                if (!bitmaps.ContainsKey(id))
                {
                    bitmaps[id] = null;
                }
            }
        }

        /// <summary>The bitmaps to save (those whose content is known).</summary>
        public ReadOnlyCollection<DtmCatalogBitmap> GetBitmaps()
        {
            return bitmaps.Where(b => b.Value != null).Select(b => new DtmCatalogBitmap(b.Key, b.Value)).ToList().AsReadOnly();
        }
    }
}
