/*
 * Callback for progress of a static function, matched by its tag.
 */
using System;
using Fdt;

namespace MelmeNix.DtmRuntime.Fdt2
{
    public delegate void StaticFunctionProgressEventHandlerFdt2(object sender, Guid staticFunctionTag, ProgressInfo progressInfo);
}
