// Stand-in FDT 2 DTM: upload and download (IOnlineOperation) of the stand-in device DTM.
using System;
using System.Collections.Generic;
using System.Text;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;

namespace SimDtmFdt2
{
    /// <summary>
    /// Upload reads each parameter of the DTM's data from the device ("READ id"), download writes
    /// each to it ("WRITE id=value"), one telegram per step through the connection the DTM holds
    /// over its parent's channel while it is online. Each step reports progress and can be cancelled.
    /// </summary>
    public sealed class SimOnlineOperation : IOnlineOperation
    {
        private readonly SimDtm _dtm;

        public SimOnlineOperation(SimDtm dtm)
        {
            _dtm = dtm;
        }

        public event DeviceStatusChangedEventHandler DeviceStatusChanged;

        public SupportedTransfer SupportedTransfers
        {
            get { return SupportedTransfer.AllTransfers; }
        }

        public IAsyncResult BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    var ids = _dtm.Data.Ids;
                    var values = new Dictionary<string, string>();
                    for (int i = 0; i < ids.Count; i++)
                    {
                        operation.Pause(0);
                        values[ids[i]] = Transfer("READ " + ids[i]);
                        Report(progress, i + 1, ids.Count, asyncState);
                    }
                    _dtm.Data.SetAll(values);
                    return null;
                },
                callback,
                asyncState);
        }

        public void CancelReadDataFromDevice(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.Cancel(asyncResult);
        }

        public void EndReadDataFromDevice(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    var ids = _dtm.Data.Ids;
                    for (int i = 0; i < ids.Count; i++)
                    {
                        operation.Pause(0);
                        var answer = Transfer("WRITE " + ids[i] + "=" + _dtm.Data.Get(ids[i]));
                        if (answer != "OK")
                        {
                            throw new FdtOperationFailedException("The device refused " + ids[i] + ": " + answer);
                        }
                        Report(progress, i + 1, ids.Count, asyncState);
                    }
                    return null;
                },
                callback,
                asyncState);
        }

        public void CancelWriteDataToDevice(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.Cancel(asyncResult);
        }

        public void EndWriteDataToDevice(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<DeviceStatus>.Start(operation => new DeviceStatus { StatusText = "PV=" + Transfer("READ PV") }, callback, asyncState);
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            return SimAsyncResult<DeviceStatus>.End(asyncResult);
        }

        private static void Report(ProgressCallback progress, int done, int total, object asyncState)
        {
            if (progress != null)
            {
                progress(new ProgressInfo(done * 100 / total), asyncState);
            }
        }

        /// <summary>Sends one telegram to the device and returns its answer.</summary>
        private string Transfer(string telegram)
        {
            var communication = _dtm.ParentCommunication;
            var reference = _dtm.CommunicationReference;
            if (communication == null || reference == null)
            {
                throw new FdtInvalidStateException("The DTM is not online.");
            }
            var request = new FdtList<TransactionRequest> { new TransactionRequest { Data = Encoding.UTF8.GetBytes(telegram) } };
            var responses = communication.EndCommunicationRequest(communication.BeginCommunicationRequest(request, reference.Value, null, null, null));
            return Encoding.UTF8.GetString(responses[0].Data ?? new byte[0]);
        }
    }
}
