/*
 * Passes the start of an all-data-info query and the completion of a parameter-enabling operation
 * to the wrapped custom configuration object, with callback, state and async result unchanged.
 */
using System;
using Fdt.Dtm.AccessControl;
using MelmeNix.DtmInterop.AdapterLib;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CustomConfigurationAdapter : ICustomConfiguration
    {
        public IAsyncResult BeginGetAllDataInfo(AsyncCallback asyncCallback, object asyncState)
        {
            return _externalCustomConfiguration.BeginGetAllDataInfo(asyncCallback, asyncState);
        }

        public void EndEnableParameters(IAsyncResult asyncResult) => _externalCustomConfiguration.EndEnableParameters(asyncResult);
    }
}
