/*
 * Delegate signature for progress reports of a running static function.
 */
using System;
using Fdt;

namespace MelmeNix.DtmRuntime.Fdt3
{
    public delegate void StaticFunctionProgressEventHandlerFdt3(object sender, Guid staticFunctionTag, ProgressInfo progressInfo);
}
