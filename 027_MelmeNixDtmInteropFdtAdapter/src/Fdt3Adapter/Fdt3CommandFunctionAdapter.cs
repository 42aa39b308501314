/*
 * Command execution cancellation is handed to pq with the caller's IAsyncResult unchanged.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3CommandFunctionAdapter : Fdt.Dtm.Functions.ICommandFunction
    {
        public void CancelExecute(IAsyncResult asyncResult)
        {
            pq.CancelExecute(asyncResult);
        }
    }
}
