// Stand-in FDT 2 DTM: the instance data access (IInstanceData) of the stand-in device DTM.
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm.DataAccess;

namespace SimDtmFdt2
{
    /// <summary>
    /// Reads and writes the DTM's own parameters (<see cref="SimDtmData"/>); a change of them is
    /// reported as a changed value, and the DTM's data as modified.
    /// </summary>
    public sealed class SimInstanceData : IInstanceData
    {
        private readonly SimDtm _dtm;
        private ModificationInDtm _modifiedInDtm = ModificationInDtm.NotModified;

        public SimInstanceData(SimDtm dtm)
        {
            _dtm = dtm;
            _dtm.Data.Changed += OnChanged;
        }

        public event DataInfoChangedEventHandler DataInfoChanged;

        public event ModifiedInDtmChangedEventHandler ModifiedInDtmChanged;

        public event DataInfoChangedEventHandler DataValueChanged;

        public ModificationInDtm ModifiedInDtm
        {
            get { return _modifiedInDtm; }
        }

        public IAsyncResult BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<DataInfo>.Start(
                operation =>
                {
                    var dataInfo = new DataInfo();
                    foreach (var id in _dtm.Data.Ids)
                    {
                        dataInfo.DeviceDataItems.Add(new Data(id, id, id, true, true, null));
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
                operation => new FdtList<ResponseInfo>(readRequests.Select(request => new ResponseInfo { Id = request.Id, Value = Get(request.Id) })),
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
                    foreach (var request in writeRequests)
                    {
                        Get(request.Id);
                    }
                    _dtm.Data.SetAll(writeRequests.ToDictionary(request => request.Id, request => request.Value));
                    return new FdtList<ResponseInfo>(writeRequests.Select(request => new ResponseInfo { Id = request.Id, Value = Get(request.Id) }));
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

        private string Get(string id)
        {
            var value = _dtm.Data.Get(id);
            if (value == null)
            {
                throw new FdtInvalidReferenceException("Unknown parameter '" + id + "'.");
            }
            return value;
        }

        private void OnChanged(IList<string> ids)
        {
            if (DataValueChanged != null)
            {
                DataValueChanged(_dtm.DtmSystemTag, new FdtList<IdReference>(ids.Select(id => new IdReference { Id = id })));
            }
            if (_modifiedInDtm != ModificationInDtm.Modified)
            {
                _modifiedInDtm = ModificationInDtm.Modified;
                if (ModifiedInDtmChanged != null)
                {
                    ModifiedInDtmChanged(_dtm.DtmSystemTag, true);
                }
            }
        }
    }
}
