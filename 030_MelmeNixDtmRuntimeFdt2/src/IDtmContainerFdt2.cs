using System;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Container of a running FDT 2 DTM: the DTM object, its state, functions, user interfaces and communication.
    /// </summary>
    public interface IDtmContainerFdt2 : IDtmContainer
    {
    }
}
