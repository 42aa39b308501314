using System;
using MelmeNix.Runtime;
namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Events of an FDT 2 static function proxy: its progress, its end and its disposal.
    /// </summary>
    public interface IStaticFunctionEventsFdt2
    {
        event DisposedEventHandler Disposed;

        event StaticFunctionProgressEventHandlerFdt2 StaticFunctionProgress;

        event StaticFunctionFinishedEventHandlerFdt2 StaticFunctionFinished;
    }
}
