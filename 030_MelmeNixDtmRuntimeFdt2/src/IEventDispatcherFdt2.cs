using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Dispatches the events of FDT 2 DTMs to the DTMs that take part in them (parents of a changed child).
    /// </summary>
    public interface IEventDispatcherFdt2
    {
    }
}
