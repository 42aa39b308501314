using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Supplies the bus addresses of FDT 2 DTMs: the caller may provide one for the protocols it supports.
    /// </summary>
    public interface ICustomBusAddressProviderFdt2
    {
    }
}
