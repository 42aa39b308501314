/*
 * Passes cancellation of a command function call straight to the wrapped external command
 * function, using the same async result.
 */
using System;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommandFunctionAdapter : ICommandFunction
    {
        public void CancelExecute(IAsyncResult commandFunctionResult)
        {
            _externalCommandFunction.CancelExecute(commandFunctionResult);
        }
    }
}
