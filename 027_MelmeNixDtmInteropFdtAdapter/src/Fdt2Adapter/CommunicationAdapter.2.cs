/*
 * Forwards cancellation of pending connect operations and of communication requests to the wrapped
 * external communication object, handing each caller's IAsyncResult through unchanged.
 */
using System;
using Fdt.Communication;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommunicationAdapter : ICommunication
    {
        public void CancelConnect(IAsyncResult commonCommunicationAsynchState)
        {
            _externalCommunication.CancelConnect(commonCommunicationAsynchState);
        }

        public void CancelCommunicationRequest(IAsyncResult asynchState)
        {
            _externalCommunication.CancelCommunicationRequest(asynchState);
        }
    }
}
