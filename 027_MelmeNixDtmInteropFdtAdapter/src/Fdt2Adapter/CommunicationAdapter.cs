/*
 * Forwards cancellation of a pending connect or a pending communication request to the wrapped
 * communication object, passing the IAsyncResult unchanged.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommunicationAdapter : Fdt.Communication.ICommunication
    {
        public void CancelConnect(IAsyncResult ar)
        {
            adaptedInterface.CancelConnect(ar);
        }

        public void CancelCommunicationRequest(IAsyncResult ar)
        {
            adaptedInterface.CancelCommunicationRequest(ar);
        }
    }
}
