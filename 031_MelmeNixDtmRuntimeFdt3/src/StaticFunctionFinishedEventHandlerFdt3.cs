/*
 * Delegate signature for the end of a static function run with its result.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt3
{
    public delegate void StaticFunctionFinishedEventHandlerFdt3(object sender, Guid staticFunctionTag, int operationTicket, AsyncOperationResult<FunctionResult> result);
}
