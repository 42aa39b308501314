/*
 * Registers AutoMapper conversions that decode raw image bytes into an Icon or a Bitmap, each read
 * from a MemoryStream over the source byte array.
 */
using System.Drawing;
using System.IO;
using AutoMapper;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    internal class DrawingMapperProfile : Profile
    {
        public DrawingMapperProfile()
        {
            CreateMap<byte[], Icon>()
                .ConvertUsing((s, d) =>
                {
                    using (var iconStream = new MemoryStream(s))
                    {
                        return new Icon(iconStream);
                    }
                });

            CreateMap<byte[], Bitmap>()
                .ConvertUsing((s, d) =>
                {
                    using (var bitmapStream = new MemoryStream(s))
                    using (var tempBitmap = new Bitmap(bitmapStream))
                    {
                        // The decoded bitmap is copied before its stream is disposed. A GDI+
                        // Bitmap built from a stream needs that stream to stay open for its
                        // lifetime, but the copy does not.
                        return new Bitmap(tempBitmap);
                    }
                });
        }
    }
}
