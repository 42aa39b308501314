using System;
using System.Drawing;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Identifies an image (icon or bitmap) of a device type in the catalog record.
    /// </summary>
    [Serializable]
    public sealed class FdtImageId : IEquatable<FdtImageId>
    {
        public FdtImageId(Guid deviceTypeId, string imageId)
        {
            DeviceTypeId = deviceTypeId;
            ImageId = imageId;
        }

        public Guid DeviceTypeId { get; private set; }

        public string ImageId { get; private set; }

        public bool Equals(FdtImageId other)
        {
            return other != null && other.DeviceTypeId == DeviceTypeId && string.Equals(other.ImageId, ImageId, StringComparison.Ordinal);
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as FdtImageId);
        }

        public override int GetHashCode()
        {
            return DeviceTypeId.GetHashCode() ^ (ImageId ?? string.Empty).GetHashCode();
        }
    }

    /// <summary>
    /// A device type's icon as the catalog record stores it.
    /// </summary>
    [Serializable]
    public sealed class DTMCatalogIcon
    {
        public DTMCatalogIcon(Guid deviceTypeId, string iconId, Icon icon)
        {
            DeviceTypeId = deviceTypeId;
            IconId = iconId;
            Icon = icon;
        }

        public Guid DeviceTypeId { get; private set; }

        public string IconId { get; private set; }

        public Icon Icon { get; private set; }
    }

    /// <summary>
    /// A device type's bitmap as the catalog record stores it.
    /// </summary>
    [Serializable]
    public sealed class DtmCatalogBitmap
    {
        public DtmCatalogBitmap(FdtImageId id, Bitmap bitmap)
        {
            Id = id;
            Bitmap = bitmap;
        }

        public FdtImageId Id { get; private set; }

        public Bitmap Bitmap { get; private set; }
    }
}
