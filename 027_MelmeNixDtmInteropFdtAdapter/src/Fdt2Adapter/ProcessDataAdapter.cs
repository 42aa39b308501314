/*
 * Forwards process data requests and I/O signal settings for a DTM instance to om. Every argument,
 * including the instance id, is kept exactly as received.
 */
using System;
using Fdt.Dtm.IO;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ProcessDataAdapter : IProcessData
    {
        public IAsyncResult BeginGetProcessData(Guid dtmInstanceId, AsyncCallback callback, Object asyncState)
        {
            return om.BeginGetProcessData(dtmInstanceId, callback, asyncState);
        }

        public void SetIOSignalInfo(Guid dtmInstanceId, string address, string name, bool modulo)
        {
            om.SetIOSignalInfo(dtmInstanceId, address, name, modulo);
        }
    }
}
