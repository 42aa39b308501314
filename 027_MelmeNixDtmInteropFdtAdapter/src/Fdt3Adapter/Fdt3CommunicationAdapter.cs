/*
 * Cancels connect and communication requests on pr. Each cancel passes the caller's IAsyncResult
 * unchanged, so pr decides what to do with it.
 */
using System;
using Fdt.Communication;
using Fdt.Datatypes;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3CommunicationAdapter : Fdt.Communication.ICommunication
    {
        public void CancelConnect(System.IAsyncResult asyncResult)
        {
            pr.CancelConnect(asyncResult);
        }

        public void CancelCommunicationRequest(System.IAsyncResult asyncResult)
        {
            pr.CancelCommunicationRequest(asyncResult);
        }
    }
}
