/*
 * Converts icons and bitmaps to and from byte arrays through in-memory streams, so images can be
 * passed around as plain bytes and rebuilt later.
 */
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    public static class ByteExtention
    {
        public static byte[] ToByteArray(this Icon icon)
        {
            using (var ms = new MemoryStream())
            {
                icon.Save(ms);
                return ms.ToArray();
            }
        }
        public static byte[] ToByteArray(this Bitmap image)
        {
            using (var ms = new MemoryStream())
            {
                // An in-memory bitmap reports MemoryBmp as its raw format, which has no encoder,
                // so PNG is used instead; other images keep their original format.
                var format = image.RawFormat.Equals(ImageFormat.MemoryBmp) ? ImageFormat.Png : image.RawFormat;
                image.Save(ms, format);
                return ms.ToArray();
            }
        }

        public static Icon ToIcon(this byte[] bytes)
        {
            using (var ms = new MemoryStream(bytes))
            {
                return new Icon(ms);
            }
        }
        public static Bitmap ToBitmap(this byte[] bytes)
        {
            using (var ms = new MemoryStream(bytes))
            {
                using (Bitmap img = new Bitmap(ms))
                {
                    // A Bitmap loaded from a stream depends on that stream, so a copy is returned
                    // that stays usable after both streams are disposed.
                    return new Bitmap(img);
                }
            }
        }

    }
}
