/*
 * Starts a port information request on ol and returns ol's IAsyncResult, with callback and state
 * unchanged.
 */
using System;
using Fdt.Dtm.Network;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class PortsAdapter : IPorts
    {
        public IAsyncResult BeginGetPortInfo(AsyncCallback callback, object asyncState)
        {
            return (ol.BeginGetPortInfo(callback, asyncState));
        }
    }
}
