/*
 * Adapts IProcessImage onto oq. The process image info request passes its request string and
 * callbacks through, with only the progress callback replaced by CallbackAdapterFactory.zy.
 * Cancel, signal info and end calls go to oq unchanged.
 */
using System;
using Fdt.Dtm.ProcessImage;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ProcessImageAdapter : IProcessImage
    {
        /// <summary>
        /// The returned IAsyncResult is oq's own. Pass it to CancelGetProcessImageInfo to stop this
        /// request.
        /// </summary>
        public IAsyncResult BeginGetProcessImageInfo(string setProcessImageRequest, Fdt.ProgressCallback progressCallback, AsyncCallback callback, Object asyncState)
        {
            return oq.BeginGetProcessImageInfo(setProcessImageRequest, CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void CancelGetProcessImageInfo(IAsyncResult asyncResult)
        {
            oq.CancelGetProcessImageInfo(asyncResult);
        }

        public void SetIOSignalInfo(string address, string name, bool modulo)
        {
            oq.SetIOSignalInfo(address, name, modulo);
        }

        public void EndSetProcessImageInfo(IAsyncResult asyncResult)
        {
            oq.EndSetProcessImageInfo(asyncResult);
        }
    }
}
