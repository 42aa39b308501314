using System;

namespace MelmeNix.DtmInterop
{
    /// <summary>
    /// Hands DTMs, communication channels and type infos of any FDT version to FDT 2 DTMs in their FDT 2 form.
    /// </summary>
    public interface IDtmInteropManagerFdt2
    {
    }
}
