/*
 * Starts the request for all data info and completes parameter enabling on qj. Callbacks, state
 * and IAsyncResult values pass through unchanged.
 */
using System;
using Fdt.Dtm.AccessControl;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3CustomConfigurationAdapter : Fdt.Dtm.AccessControl.ICustomConfiguration
    {
        public IAsyncResult BeginGetAllDataInfo(AsyncCallback callback, object asyncState)
        {
            return qj.BeginGetAllDataInfo(callback, asyncState);
        }

        public void EndEnableParameters(IAsyncResult asyncResult)
        {
            qj.EndEnableParameters(asyncResult);
        }
    }
}
