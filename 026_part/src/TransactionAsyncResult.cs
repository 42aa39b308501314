/*
 * Splits one batch of transaction requests into one TransactionAsyncResult2 operation per request,
 * and completes once every operation reports finished. SendItems builds the operations and
 * registers each with the channel host. HandleOperationCompleted unregisters a finished operation,
 * reports partial progress and tries to complete. CompleteItems executes every operation and then
 * tries to complete. Completion gathers each operation's response in request order, passes the
 * list through Fdt2DatatypeHelper.GetValidList, stores it for GetResponses and calls SetComplete.
 * SendItems must run first, because the other paths read the operation list it creates.
 */
using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt2;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using MelmeNix.Runtime.Utilities;

internal sealed class TransactionAsyncResult : AsyncResult
{
    private readonly ClientSession adapter;
    private readonly Fdt.FdtList<Fdt.Communication.TransactionRequest> transactionRequestList;
    private readonly IChannelHost exceptionForwarder;
    private readonly IInteropLogger interopLogger;
    private List<TransactionAsyncResult2> fdt2FdtTransactionRequestAsyncOperations;
    private Fdt.FdtList<Fdt.Communication.TransactionResponse> transactionResponseList;
    private readonly Fdt.ProgressCallback<Fdt.FdtList<Fdt.Communication.TransactionResponse>> progressCallbackForwarder;

    /// <summary>
    /// Constructor
    /// </summary>
    public TransactionAsyncResult(ClientSession fdt2Fdt1Adapter, Fdt.FdtList<Fdt.Communication.TransactionRequest> fdt2TransactionRequests, AsyncCallback callback, Fdt.ProgressCallback<Fdt.FdtList<Fdt.Communication.TransactionResponse>> progressCallback, object userState, IChannelHost interopExceptionForwarder)
        : base(callback, userState)
    {
        adapter = fdt2Fdt1Adapter;
        progressCallbackForwarder = progressCallback;
        transactionRequestList = fdt2TransactionRequests;
        exceptionForwarder = interopExceptionForwarder;
        interopLogger = exceptionForwarder.GetLogger();

        if (interopLogger != null)
        {
            interopLogger.LogInfo("start of FDT2.0 transaction");
            // Each request is logged under a label carrying its index, such as
            // Fdt2TransactionRequest0 and then Fdt2TransactionRequest1. The invariant culture
            // keeps these labels the same on every locale.
            for (int requestIndex = 0; requestIndex < transactionRequestList.Count; ++requestIndex)
            {
                interopLogger.LogDataType<Fdt.Communication.TransactionRequest>("Fdt2TransactionRequest" + requestIndex.ToString(CultureInfo.InvariantCulture), transactionRequestList[requestIndex]);
            }
        }
    }
    public string GetTransactionId()
    {
        return exceptionForwarder.GetTitle();
    }

    public Fdt.FdtList<Fdt.Communication.TransactionResponse> GetResponses()
    {
        return transactionResponseList;
    }

    private void SetTransactionResponse(Fdt.FdtList<Fdt.Communication.TransactionResponse> response)
    {
        transactionResponseList = response;
    }

    public Guid GetSessionGuid()
    {
        return adapter.GetCommunicationReference();
    }

    public Guid GetClientGuid()
    {
        return adapter.GetProtocolId();
    }

    public Fdt.Transformers.FdtCommunicationSchemaTransformer GetSchemaTransformer()
    {
        return adapter.GetSchemaTransformer();
    }

    public Fdt.ProgressCallback<Fdt.FdtList<Fdt.Communication.TransactionResponse>> GetProgressCallback()
    {
        return progressCallbackForwarder;
    }

    public void SendItems()
    {
        // The first call builds the operation list; each operation is then registered with the
        // channel host.
        foreach (TransactionAsyncResult2 fdtTransactionRequestAsyncOperation in FdtTransactionRequestAsyncOperations())
        {
            exceptionForwarder.Register(fdtTransactionRequestAsyncOperation);
        }
    }

    public void HandleOperationCompleted(AsyncOperationBase asyncResult)
    {
        exceptionForwarder.Unregister(asyncResult);
        CheckProgessAndCompletness();
        TryCompleteCallBack();
    }

    public void CompleteItems()
    {
        // This reads the field directly, so SendItems must already have built the list.
        foreach (TransactionAsyncResult2 fdtTransactionRequestAsyncOperation in fdt2FdtTransactionRequestAsyncOperations)
        {
            fdtTransactionRequestAsyncOperation.Execute();
        }
        TryCompleteCallBack();
    }

    private List<TransactionAsyncResult2> FdtTransactionRequestAsyncOperations()
    {
        // The list is built once, one operation per request in the same order, so the gathered
        // responses line up with their requests.
        if (fdt2FdtTransactionRequestAsyncOperations == null)
        {
            fdt2FdtTransactionRequestAsyncOperations = transactionRequestList.Select(request =>
                new TransactionAsyncResult2(this, adapter, interopLogger, request)).ToList();
        }

        return fdt2FdtTransactionRequestAsyncOperations;
    }

    private void TryCompleteCallBack()
    {
        // The non-short-circuit & calls IsFinished on every operation. An empty list yields true,
        // so a batch with no requests completes with an empty response list.
        bool allTransactionsReady = fdt2FdtTransactionRequestAsyncOperations.Aggregate(true, (prevReady, fdtOperation) => prevReady & fdtOperation.IsFinished());
        if (allTransactionsReady)
        {
            Fdt.FdtList<Fdt.Communication.TransactionResponse> responses = new Fdt.FdtList<Fdt.Communication.TransactionResponse>();
            foreach (TransactionAsyncResult2 fdtOperation in fdt2FdtTransactionRequestAsyncOperations)
            {
                responses.Add(fdtOperation.GetResponse());
            }

            SetTransactionResponse(Fdt2DatatypeHelper.GetValidList(responses));

            // Transaction is completed at this point.
            SetComplete();
        }
    }

    private void CheckProgessAndCompletness()
    {
        // Any exception from building the progress data or from the callback itself is swallowed,
        // so the completion attempt that follows in HandleOperationCompleted still runs.
        try
        {
            if (GetProgressCallback() != null)
            {
                bool allTransactionsReady = fdt2FdtTransactionRequestAsyncOperations.Aggregate(true, (prevReady, fdtOperation) => prevReady & fdtOperation.IsFinished());
                if (!allTransactionsReady)
                {
                    Fdt.FdtList<Fdt.Communication.TransactionResponse> responses = new Fdt.FdtList<Fdt.Communication.TransactionResponse>();
                    responses.AddRange(fdt2FdtTransactionRequestAsyncOperations.Where((fdtOperation) => fdtOperation.IsFinished()).Select((fdtOperation) => fdtOperation.GetResponse()));
                    // Integer division truncates: with 1 of 3 finished, 1*100/3 gives 33, and with
                    // 3 of 4 it gives 75. The divisor is never zero here, because an empty list
                    // counts as all ready and skips this branch.
                    int percent = responses.Count * 100 / fdt2FdtTransactionRequestAsyncOperations.Count;
                    Fdt.FdtList<Fdt.Communication.TransactionResponse> validResponses = Fdt2DatatypeHelper.GetValidList(responses);
                    // The callback receives only the finished operations' responses, filtered by
                    // GetValidList, together with AsyncState.
                    GetProgressCallback().Invoke(new Fdt.ProgressInfo<Fdt.FdtList<Fdt.Communication.TransactionResponse>>(percent, validResponses), AsyncState);
                }
            }
        }
        // we don't want to crash within the progress callback
        catch
        {
        }
    }
}
