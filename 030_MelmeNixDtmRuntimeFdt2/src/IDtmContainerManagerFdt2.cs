using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Starts, loads and finds the FDT 2 DTM containers of a project.
    /// </summary>
    public interface IDtmContainerManagerFdt2 : IDtmContainerManagerBase
    {
    }
}
