using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// A user interface function of an FDT 2 DTM opened in the frame.
    /// </summary>
    public interface IDtmUiContainerFdt2 : IDisposable
    {
    }
}
