/*
 * Disposable host that loads an ActiveX control by ProgID, sizable or fixed.
 */
using System;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.ActiveXHosts
{
    internal interface IActiveXHost : IDisposable
    {
        object LoadActiveXControl(string progId, bool sizable);
    }
}
