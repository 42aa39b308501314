/*
 * Forwards DTM information queries to a wrapped information object. The progress callback for the
 * asynchronous type query is wrapped, and icon and bitmap results are converted to byte arrays.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt;
    using Fdt.Dtm;

    using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

    /// <summary>
    /// Implements Fdt.Dtm.IDtmInformation.
    /// </summary>
    internal partial class Fdt3DtmInformationAdapter : IDtmInformation
    {
        public IAsyncResult BeginGetSupportedTypes(ProgressCallback callback, AsyncCallback asyncCallback, object asyncState)
        {
            return _fdt3DtmInfo.BeginGetSupportedTypes(CallbackAdapterFactory.Wrap(callback), asyncCallback, asyncState);
        }

        public Byte[] GetFdtIcon(String version)
        {
            // Converts the wrapped result with ToByteArray on each call; nothing is cached, so
            // repeated calls query the wrapped object again.
            return _fdt3DtmInfo.GetFdtIcon(version).ToByteArray();
        }

        public Byte[] GetFdtBitmap(String version)
        {
            return _fdt3DtmInfo.GetFdtBitmap(version).ToByteArray();
        }
    }
}
