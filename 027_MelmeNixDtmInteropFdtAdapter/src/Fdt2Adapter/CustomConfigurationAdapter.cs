/*
 * Forwards two custom-configuration calls to the wrapped object. The async callback, state and
 * IAsyncResult pass through unchanged, with no conversion.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CustomConfigurationAdapter : Fdt.Dtm.AccessControl.ICustomConfiguration
    {
        public IAsyncResult BeginGetAllDataInfo(AsyncCallback callback, object state)
        {
            return adaptedInterface.BeginGetAllDataInfo(callback, state);
        }

        public void EndEnableParameters(IAsyncResult ar)
        {
            adaptedInterface.EndEnableParameters(ar);
        }
    }
}
