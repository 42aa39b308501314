/*
 * Adapts IOnlineOperation onto oh for device read, write and status operations. Each Begin call
 * swaps its progress callback for the one from CallbackAdapterFactory.zy and passes the completion
 * callback and state unchanged. The IAsyncResult handed back is oh's, and it must be given to the
 * matching Cancel or End call here. SupportedTransfers is mapped from oh with DataMapper on every
 * read.
 */
using System;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class OnlineOperationAdapter : Fdt.Dtm.IOnlineOperation
    {
        public SupportedTransfer SupportedTransfers
        {
            get { return DataMapper.MapValue<SupportedTransfer>(oh.SupportedTransfers); }
        }

        /// <summary>
        /// Read pairing: call BeginReadDataFromDevice, then CancelReadDataFromDevice or
        /// EndReadDataFromDevice with the same IAsyncResult.
        /// </summary>
        public IAsyncResult BeginReadDataFromDevice(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return oh.BeginReadDataFromDevice(CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void CancelReadDataFromDevice(IAsyncResult asyncResult)
        {
            oh.CancelReadDataFromDevice(asyncResult);
        }

        public void EndReadDataFromDevice(IAsyncResult asyncResult)
        {
            oh.EndReadDataFromDevice(asyncResult);
        }

        /// <summary>
        /// Write pairing mirrors read. The IAsyncResult from here goes to CancelWriteDataToDevice
        /// or EndWriteDataToDevice.
        /// </summary>
        public IAsyncResult BeginWriteDataToDevice(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return oh.BeginWriteDataToDevice(CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void CancelWriteDataToDevice(IAsyncResult asyncResult)
        {
            oh.CancelWriteDataToDevice(asyncResult);
        }

        public void EndWriteDataToDevice(IAsyncResult asyncResult)
        {
            oh.EndWriteDataToDevice(asyncResult);
        }

        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return oh.BeginReadDeviceStatus(CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }
    }
}
