/*
 * Passes network info validation cancel and end calls to og unchanged. EndValidateNetworkInfo
 * returns og's verdict as is, and any exception from og reaches the caller.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class NetworkInfoValidationAdapter : Fdt.Dtm.INetworkInfoValidation
    {
        public void CancelValidateNetworkInfo(IAsyncResult asyncResult)
        {
            og.CancelValidateNetworkInfo(asyncResult);
        }

        public bool EndValidateNetworkInfo(IAsyncResult asyncResult)
        {
            return (og.EndValidateNetworkInfo(asyncResult));
        }
    }
}
