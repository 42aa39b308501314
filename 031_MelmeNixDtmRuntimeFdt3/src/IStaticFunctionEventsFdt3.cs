using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Events of an FDT 3 static function proxy: its progress, its end and its disposal.
    /// </summary>
    public interface IStaticFunctionEventsFdt3
    {
        event DisposedEventHandler Disposed;

        event StaticFunctionProgressEventHandlerFdt3 StaticFunctionProgress;

        event StaticFunctionFinishedEventHandlerFdt3 StaticFunctionFinished;
    }
}
