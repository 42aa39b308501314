/*
 * Forwards cancellation of a command execution to the wrapped command function, passing its async
 * result through.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommandFunctionAdapter : Fdt.Dtm.Functions.ICommandFunction
    {
        public void CancelExecute(IAsyncResult ar)
        {
            adaptedInterface.CancelExecute(ar);
        }
    }
}
