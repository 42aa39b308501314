// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Fits;

namespace SimDtmFdt3
{
    /// <summary>
    /// The messages between the DTM's web user interface and the DTM (FDT 3 "FITS" JSON requests): "getParameters"
    /// answers the parameter store, "setParameters" (params: name/value dictionary) changes it, "readDevice" answers
    /// the connected device's parameters.
    /// </summary>
    internal sealed class SimUiMessaging : IDtmUiMessaging, IDtmUiMessagingJson
    {
        private readonly SimParameterStore store;
        private readonly Func<SimDevice> connectedDevice;

        public SimUiMessaging(SimParameterStore store, Func<SimDevice> connectedDevice)
        {
            this.store = store;
            this.connectedDevice = connectedDevice;
        }

        public event TransactionStartedEventHandler TransactionStarted;
        public event TransactionCommittedEventHandler TransactionCommitted;
        public event TransactionClosedEventHandler TransactionClosed;
        public event DtmUiEventOccuredEventHandler DtmSpecificEventOccured;
        public event Action<DtmWebUiMessage[]> DtmSpecificEventOccuredJson;
        public event Action<FdtFitsDataSubSetInfo[]> TransactionCommittedJson;

        public DtmMessageTypes UiMessageTypes => new DtmMessageTypes();

        public IAsyncResult BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState)
        {
            // The typed (non JSON) messages carry nothing in the stand-in's data types: answered empty.
            return SimAsyncResult.Start(_ => new FdtList<DtmResponseMessage>(), callback, asyncState);
        }

        public void CancelSendMessages(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public FdtList<DtmResponseMessage> EndSendMessages(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<DtmResponseMessage>>(asyncResult);
        }

        public IAsyncResult BeginSendMessagesJson(FdtFitsRequest request, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => Handle(request), callback, asyncState);
        }

        public FdtFitsResponse EndSendMessagesJson(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtFitsResponse>(asyncResult);
        }

        public void CancelSendMessagesJson(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        private FdtFitsResponse Handle(FdtFitsRequest request)
        {
            var response = new FdtFitsResponse { id = request?.id };
            switch (request?.method)
            {
                case "getParameters":
                    response.result = store.GetAll();
                    break;
                case "setParameters":
                    if (request.@params is IDictionary<string, string> values)
                    {
                        TransactionStarted?.Invoke();
                        store.SetAll(values);
                        TransactionCommittedJson?.Invoke(new FdtFitsDataSubSetInfo[0]);
                        TransactionClosed?.Invoke();
                        response.result = values.Count;
                    }
                    else
                    {
                        response.error = new FdtFitsError { code = 2, message = "setParameters needs a name/value dictionary." };
                    }

                    break;
                case "readDevice":
                    SimDevice device = connectedDevice();
                    if (device == null)
                    {
                        response.error = new FdtFitsError { code = 3, message = "The DTM is not online." };
                    }
                    else
                    {
                        response.result = device.ReadAll();
                    }

                    break;
                default:
                    response.error = new FdtFitsError { code = 1, message = "Unknown method " + request?.method + "." };
                    break;
            }

            return response;
        }
    }
}
