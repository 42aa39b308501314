/*
 * Tracks one asynchronous subscribe call on a communication channel from request to completion.
 * StartRequest creates a request handler and registers it with the channel host. When the response
 * arrives, the handler either forwards an error to the async result or parses a SubscribeResponse
 * and calls CompleteRequest. Completion stores the response, gives the host a response handler for
 * later traffic, attaches this result to the host's context binder and marks it complete; later
 * transactions reach the caller through ForwardTransaction. Abort reports a closed connection
 * unless the request has already finished.
 */
using System;

using Fdt;
using Fdt.Communication;
using Fdt.Datatypes;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System.Linq.Expressions;
using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.Utilities;
using Fdt.Transformers;
using Fdt.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt1;
using Fdt.Diagnostic;
using CommunicationError = Fdt.Communication.CommunicationError;

internal sealed class SubscribeAsyncResult : AsyncResult
{
    private readonly ClientSession processingAspects;
    private readonly SubscribeRequest subscribeRequest;
    private readonly SubscriptionCallback subscriptionCallback;

    private readonly IChannelHost subscriptionPoll;

    private readonly IInteropLogger logger;
    private SubscribeRequestHandler messageContext;

    private SubscribeResponseHandler transactionResponseHandler;

    private SubscribeResponse response;

    public SubscribeAsyncResult(
        ClientSession processingAspects,
        SubscribeRequest subscribeRequest,
        AsyncCallback asyncCallback,
        SubscriptionCallback subscriptionCallback,
        Object asyncState,
        IChannelHost subscriptionPoll)
        : base(asyncCallback, asyncState)
    {
        this.processingAspects = processingAspects;
        this.subscribeRequest = subscribeRequest;
        this.subscriptionCallback = subscriptionCallback;
        this.subscriptionPoll = subscriptionPoll;

        // The logger comes from the channel host and may be null; the input request is logged
        // during construction.
        this.logger = this.subscriptionPoll.GetLogger();
        this.logger?.LogDataType("InputData", this.subscribeRequest);
    }

    public string GetServiceName()
    {
        return this.subscriptionPoll.GetTitle();
    }

    public SubscribeResponse GetResponse()
    {
        return response;
    }

    private void SetResponse(SubscribeResponse value)
    {
        response = value;
    }

    public ClientSession GetCommChannel()
    {
        return processingAspects;
    }

    public Guid GetCommunicationReference()
    {
        return processingAspects.GetCommunicationReference();
    }

    public Guid GetProtocolId()
    {
        return processingAspects.GetProtocolId();
    }

    public FdtCommunicationSchemaTransformer GetSchemaTransformer()
    {
        return processingAspects.GetSchemaTransformer();
    }

    public string GetRequestId()
    {
        // Valid only after StartRequest, because the invoke id belongs to the request handler that
        // StartRequest creates.
        if (messageContext == null)
        {
            throw new InvalidOperationException("The subscribe request has not been started.");
        }

        return messageContext.GetInvokeId();
    }

    #region Process responses

    /// <summary>
    /// Records the subscribe response, hands the transaction over to the channel host
    /// and sets <see cref="AsyncResult.IsCompleted"/>.
    /// </summary>
    /// <param name="result">The communication result.</param>
    public void CompleteRequest(SubscribeResponse result)
    {
        SetResponse(result);
        // The response handler is created before Exchange, which receives both the request and
        // response handlers. SetComplete runs last, so waiters see the stored response and the
        // attached context.
        transactionResponseHandler = CreateResponseHandler();
        subscriptionPoll.Exchange(messageContext, transactionResponseHandler);

        subscriptionPoll.GetContextBinder().Attach(this);

        base.SetComplete();
    }

    public void ForwardTransaction(TransactionResponse response)
    {
        subscriptionCallback(response);
    }

    #endregion

    public void Abort()
    {
        // Execute on the request handler forwards an FdtConnectionAbortedException only if no
        // response or error has finished the request yet.
        messageContext.Execute();
    }

    public void StartRequest()
    {
        messageContext = CreateRequestHandler();
        this.subscriptionPoll.Register(messageContext);
    }

    private SubscribeRequestHandler CreateRequestHandler()
    {
        return new SubscribeRequestHandler(this, processingAspects, logger, subscribeRequest);
    }

    private SubscribeResponseHandler CreateResponseHandler()
    {
        return new SubscribeResponseHandler(this, processingAspects, logger);
    }
}

internal sealed class SubscribeRequestHandler : AsyncOperationBase
{
    private readonly SubscribeAsyncResult asyncResult;
    private readonly SubscribeRequest subscribeRequest;

    public SubscribeRequestHandler(SubscribeAsyncResult asyncResult, ClientSession processingEnv, IInteropLogger logger, SubscribeRequest subscribeRequest)
    : base(processingEnv, logger, null)
    {
        this.asyncResult = asyncResult;
        this.subscribeRequest = subscribeRequest;
    }

    public override void Execute()
    {
        if (!this.IsFinished())
        {
            asyncResult.ForwardException(new FdtConnectionAbortedException("The connection has been closed."));
        }
    }

    protected override string BuildRequestXml()
    {
        var value = this.GetSchemaTransformer().CreateSubscribeRequestXml(this.subscribeRequest);
        return TransformerXmlHelper.ProcessXml(value);
    }

    protected override void ProcessResponse(string message)
    {
        // Parsing failures are logged and then reported the same way as transport exceptions.
        try
        {
            if (ProcessError(message))
            {
                return;
            }

            ProcessSubscribeResponse(message);
        }
        catch (Exception exception)
        {
            this.GetLogger()?.LogException(exception);
            ProcessException(exception);
        }
    }

    protected override void ProcessException(Exception exception)
    {
        // Any exception becomes a "broken and indeterminate state" communication error named after
        // the channel host's title, with the exception message as its descriptor.
        CommunicationError communicationError = new CommunicationError(CommunicationErrors.CommunicationBrokenAndIndeterminateState, asyncResult.GetServiceName());

        communicationError.ErrorDescriptor = exception.Message;
        ProcessCommunicationError(communicationError);
    }

    private void ProcessSubscribeResponse(string message)
    {
        SubscribeResponse response = GetSchemaTransformer().CreateSubscribeResponseFromXml(message);

        // Marked finished before completion, so a later abort does not report an error.
        this.SetFinished(true);

        // For the FF H1 protocol, the communication reference in the response is replaced with the
        // session's own reference.
        if (asyncResult.GetProtocolId() == FFOperations.FFH1ProtocolId)
        {
            response.CommunicationReference = asyncResult.GetCommunicationReference();
        }

        asyncResult.CompleteRequest(response);
    }

    private bool ProcessError(string xml)
    {
        // Returns false for normal responses, so the caller goes on to parse a subscribe response;
        // error responses are converted and forwarded here.
        if (!GetSchemaTransformer().IsCommunicationError(xml))
        {
            return false;
        }

        GetLogger()?.LogInfo("Response contains an error.");

        CommunicationError communicationError = GetSchemaTransformer().CreateCommunicationErrorFromXml(xml);

        ProcessCommunicationError(communicationError);
        return true;
    }

    private void ProcessCommunicationError(CommunicationError communicationError)
    {
        FdtCommunicationErrorException exception = new FdtCommunicationErrorException("A communication error occurred.")
        {
            OccuredError = communicationError
        };

        // Every error path marks the operation finished before it forwards the exception to the
        // async result.
        this.SetFinished(true);
        asyncResult.ForwardException(exception);
    }
}
