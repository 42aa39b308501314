/*
 * Callback for a finished static function, matched by tag and operation ticket.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt2
{
    public delegate void StaticFunctionFinishedEventHandlerFdt2(object sender, Guid staticFunctionTag, int operationTicket, AsyncOperationResult<FunctionResult> result);
}
