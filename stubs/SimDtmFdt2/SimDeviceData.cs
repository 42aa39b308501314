// Stand-in FDT 2 DTM: the device data access (IDeviceData) of the stand-in DTM.
using System;
using Fdt;
using Fdt.Dtm.DataAccess;

namespace SimDtmFdt2
{
    /// <summary>
    /// Reads and writes the parameters of the simulated device, one parameter per device step;
    /// each step reports the responses so far as progress and can be cancelled.
    /// </summary>
    public sealed class SimDeviceData : IDeviceData
    {
        private const int StepMilliseconds = 20;
        private readonly SimDtm _dtm;
        private ModificationInDevice _modifiedInDevice = ModificationInDevice.NotModified;

        public SimDeviceData(SimDtm dtm)
        {
            _dtm = dtm;
        }

        public event ModifiedInDeviceChangedEventHandler ModifiedInDeviceChanged;

        public event DataInfoChangedEventHandler DataInfoChanged;

        public ModificationInDevice ModifiedInDevice
        {
            get { return _modifiedInDevice; }
        }

        public IAsyncResult BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<DataInfo>.Start(
                operation =>
                {
                    var dataInfo = new DataInfo();
                    foreach (var id in _dtm.Device.Parameters.Ids)
                    {
                        dataInfo.DeviceDataItems.Add(new Data(id, id, id, true, true, null));
                    }
                    if (progress != null)
                    {
                        progress(new ProgressInfo(100), asyncState);
                    }
                    return dataInfo;
                },
                callback,
                asyncState);
        }

        public void CancelGetDataInfo(IAsyncResult asyncResult)
        {
            SimAsyncResult<DataInfo>.Cancel(asyncResult);
        }

        public DataInfo EndGetDataInfo(IAsyncResult asyncResult)
        {
            return SimAsyncResult<DataInfo>.End(asyncResult);
        }

        public IAsyncResult BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FdtList<ResponseInfo>>.Start(
                operation =>
                {
                    var responses = new FdtList<ResponseInfo>();
                    foreach (var request in readRequests)
                    {
                        // Each step waits a fixed 20 ms and then reads the in-process simulated
                        // device object directly; unlike an FDT device DTM, no telegram goes
                        // through the parent channel's communication, whether or not the DTM is
                        // online.
                        operation.Pause(StepMilliseconds);
                        responses.Add(new ResponseInfo { Id = request.Id, Value = _dtm.Device.Read(request.Id) });
                        ReportProgress(progress, responses, readRequests.Count, asyncState);
                    }
                    return responses;
                },
                callback,
                asyncState);
        }

        public void CancelRead(IAsyncResult asyncResult)
        {
            SimAsyncResult<FdtList<ResponseInfo>>.Cancel(asyncResult);
        }

        public FdtList<ResponseInfo> EndRead(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FdtList<ResponseInfo>>.End(asyncResult);
        }

        public IAsyncResult BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FdtList<ResponseInfo>>.Start(
                operation =>
                {
                    var responses = new FdtList<ResponseInfo>();
                    foreach (var request in writeRequests)
                    {
                        operation.Pause(StepMilliseconds);
                        _dtm.Device.Write(request.Id, request.Value);
                        responses.Add(new ResponseInfo { Id = request.Id, Value = _dtm.Device.Read(request.Id) });
                        ReportProgress(progress, responses, writeRequests.Count, asyncState);
                    }
                    // ModifiedInDevice becomes Modified only once the whole write list has run,
                    // and nothing in this stub sets it back to NotModified.
                    SetModifiedInDevice();
                    return responses;
                },
                callback,
                asyncState);
        }

        public void CancelWrite(IAsyncResult asyncResult)
        {
            SimAsyncResult<FdtList<ResponseInfo>>.Cancel(asyncResult);
        }

        public FdtList<ResponseInfo> EndWrite(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FdtList<ResponseInfo>>.End(asyncResult);
        }

        private static void ReportProgress(ProgressCallback<FdtList<ResponseInfo>> progress, FdtList<ResponseInfo> responses, int total, object asyncState)
        {
            if (progress != null)
            {
                progress(new ProgressInfo<FdtList<ResponseInfo>>(responses.Count * 100 / total, new FdtList<ResponseInfo>(responses)), asyncState);
            }
        }

        private void SetModifiedInDevice()
        {
            if (_modifiedInDevice == ModificationInDevice.Modified)
            {
                return;
            }
            _modifiedInDevice = ModificationInDevice.Modified;
            if (ModifiedInDeviceChanged != null)
            {
                ModifiedInDeviceChanged(_dtm.DtmSystemTag, true);
            }
        }
    }
}
