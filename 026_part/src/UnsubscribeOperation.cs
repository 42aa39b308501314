/*
 * Carries one unsubscribe request for an UnsubscribeAsyncResult. It serializes the request to XML
 * through the schema transformer, parses the reply, and reports back either a completed
 * UnsubscribeResponse or a forwarded exception. Every outcome marks the operation finished before
 * reporting. A later Execute call therefore forwards an abort only when no reply or error has been
 * handled.
 */
using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt2;
using System;

internal sealed class UnsubscribeOperation : AsyncOperationBase
{
    private readonly UnsubscribeAsyncResult adapter;
    private readonly Fdt.Communication.UnsubscribeRequest unsubscribeRequest;
    private Fdt.Communication.UnsubscribeResponse unsubscribeResponse;

    /// <summary>
    /// Constructor
    /// </summary>
    public UnsubscribeOperation(UnsubscribeAsyncResult unsubscribeAsyncResult, ClientSession clientSession, IInteropLogger interopLogger, Fdt.Communication.UnsubscribeRequest fdtUnsubscribeRequest)
        : base(clientSession, interopLogger, null)
    {
        adapter = unsubscribeAsyncResult;
        unsubscribeRequest = fdtUnsubscribeRequest;
    }

    public Fdt.Communication.UnsubscribeResponse GetResponse()
    {
        return unsubscribeResponse;
    }

    public void SetResponse(Fdt.Communication.UnsubscribeResponse unsubscribeResponse)
    {
        this.unsubscribeResponse = unsubscribeResponse;
    }

    #region AsyncOperationBase Support Methods

    public override void Execute()
    {
        // An operation that is still unfinished when Execute runs is treated as aborted, and its
        // owner receives a connection-aborted exception.
        if (!IsFinished())
        {
            adapter.ForwardException(new Fdt.FdtConnectionAbortedException("Request has been aborted"));
        }
    }

    protected override string BuildRequestXml()
    {
        return TransformerXmlHelper.ProcessXml(GetSchemaTransformer().CreateUnsubscribeRequestXml(unsubscribeRequest));
    }

    protected override void ProcessResponse(String rspData)
    {
        try
        {
            // Error replies are checked first. For a communication error the exception has already
            // been forwarded, so parsing the reply as an unsubscribe response is skipped.
            if (RaiseCommunicationError(rspData))
            {
                return;
            }

            RaiseUnsubscribeResponse(rspData);
        }
        catch (Exception ex)
        {
            // A failure while checking or parsing the reply is logged when a logger exists, then
            // turned into an internal communication error by ProcessException.
            GetLogger()?.LogException(ex);
            ProcessException(ex);
        }
    }

    protected override void ProcessException(Exception ex)
    {
        RaiseCommunicationError(Fdt.Communication.CommunicationErrors.CommInternalError, ex.Message);
    }

    private bool RaiseCommunicationError(string response)
    {
        bool isError = GetSchemaTransformer().IsCommunicationError(response);
        if (isError)
        {
            GetLogger()?.LogInfo("communication error received respond");
            Fdt.Communication.CommunicationError communicationError = GetSchemaTransformer().CreateCommunicationErrorFromXml(response);
            Fdt.FdtCommunicationErrorException communicationException = new Fdt.FdtCommunicationErrorException("communication error received as response")
            {
                OccuredError = communicationError
            };

            // The operation is marked finished before forwarding, so a later Execute does not add
            // an abort for the same request.
            SetFinished(true);
            adapter.ForwardException(communicationException);
        }

        return isError;
    }

    private void RaiseUnsubscribeResponse(string rspData)
    {
        Fdt.Communication.UnsubscribeResponse unsubscribeResponse = GetSchemaTransformer().CreateUnsubscribeResponseFromXml(rspData);
        SetFinished(true);
        // For the FFH1 protocol id, the parsed response's CommunicationReference is replaced with
        // the owner's reference before completion.
        if (adapter.GetProtocolId() == FFOperations.FFH1ProtocolId)
        {
            unsubscribeResponse.CommunicationReference = adapter.GetOwnerReference();
        }

        adapter.CompleteUnsubscribe(unsubscribeResponse);
    }

    private void RaiseCommunicationError(Fdt.Communication.CommunicationErrors errorCode, String errorDescriptor)
    {
        // Unlike the XML overload, this builds the error from a code and a text and tags it with
        // the adapter's channel name. ProcessException calls it with CommInternalError and the
        // exception message.
        Fdt.Communication.CommunicationError communicationError = new Fdt.Communication.CommunicationError(errorCode, adapter.GetChannelName())
        {
            ErrorDescriptor = errorDescriptor
        };

        Fdt.FdtCommunicationErrorException communicationException = new Fdt.FdtCommunicationErrorException("communication error exception raised")
        {
            OccuredError = communicationError
        };

        SetFinished(true);
        adapter.ForwardException(communicationException);
    }

    #endregion
}
