using System;
using Fdt;
using Fdt.Dtm.DataAccess;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    /// <summary>
    /// Provides an asynchronous mechanism for sending and receiving the configuration data
    /// of a <see cref="IDtm"/> instance from/to a remote source.
    /// </summary>
    internal partial class DataAdapter : IData
    {
        /// <summary>
        /// Delegate for retrieving all data container of a DTM instance (see method <see cref="IData.GetDataInfo"/>)
        /// asynchronously.
        /// </summary>
        /// <param name="progressCallback">The callback object for progress information.</param>
        /// <param name="asyncCallback">Asynchronous callback delegate.</param>
        /// <param name="asynchState">Asynchronous callback parameter.</param>
        /// <returns>A reference to the asynchronous call object.</returns>
        public IAsyncResult BeginGetDataInfo(ProgressCallback progressCallback, AsyncCallback asyncCallback, object asynchState) 
        {
            // Only the progress callback needs converting; the returned handle is the external one
            // and must be passed back to the external cancel or end call.
            return _externalData.BeginGetDataInfo(CallbackAdapterFactory.CreateProgressCallbackDelegate(progressCallback), asyncCallback, asynchState);
        }

        /// <summary>
        /// Cancels the retrieving all data container of a DTM instance (see method <see cref="IData.GetDataInfo"/>) asynchronously.
        /// </summary>
        /// <param name="getDataAsynch">A reference to the asynchronous call object.</param>
        public void CancelGetDataInfo(IAsyncResult getDataAsynch) 
        {
            // The handle must be the one BeginGetDataInfo returned.
            _externalData.CancelGetDataInfo(getDataAsynch);
        }

        /// <summary>
        /// Cancels an upload from a remote source (see method <see cref="IDeviceData.Read"/>).
        /// </summary>
        /// <param name="readAsynch">A reference to the asynchronous call object.</param>
        public void CancelRead(IAsyncResult readAsynch)
        {
            // The handle must come from the external read call.
            _externalData.CancelRead(readAsynch);
        }

        /// <summary>
        /// Cancels a download to a remote source (see method <see cref="IDeviceData.Write"/>).
        /// </summary>
        /// <param name="writeAsynch">A reference to the asynchronous call object.</param>
        public void CancelWrite(IAsyncResult writeAsynch)
        {
            // The handle must come from the external write call.
            _externalData.CancelWrite(writeAsynch);
        }
    }
}
