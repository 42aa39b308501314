/*
 * Forwards information queries to iz. Supported-type queries pass a progress callback converted by
 * CallbackAdapterFactory.zy. Icons and bitmaps are fetched by name from iz and converted with
 * ByteExtention.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.ProcessImage;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using System;
using System.Drawing;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmInformationAdapter : IDtmInformation
    {
        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progressCallback, AsyncCallback asyncCallback, object state)
		{
			return iz.BeginGetSupportedTypes(CallbackAdapterFactory.zy(progressCallback), asyncCallback, state);
		}

		public Icon GetFdtIcon(string iconName)
		{
			// The name goes to iz unchanged, and iz's result is turned into an Icon by
			// ByteExtention.ToIcon; GetFdtBitmap does the same with ToBitmap.
			return ByteExtention.ToIcon(iz.GetFdtIcon(iconName));
		}

		public Bitmap GetFdtBitmap(string bitmapName)
		{
			return ByteExtention.ToBitmap(iz.GetFdtBitmap(bitmapName));
		}
	}
}
