using System;
using Fdt.Communication;
using MelmeNix.DtmInterop;

/// <summary>
/// Takes over the invoke id of an accepted subscription: every further FDT 1.2 transaction response under that id is
/// subscribed data, handed to the subscription's callback as an FDT 2 transaction response.
/// </summary>
internal sealed class SubscribeResponseHandler : AsyncOperationBase
{
    private readonly SubscribeAsyncResult asyncResult;

    public SubscribeResponseHandler(SubscribeAsyncResult asyncResult, ClientSession processingEnv, IInteropLogger logger)
        : base(processingEnv, logger, asyncResult.GetRequestId())
    {
        this.asyncResult = asyncResult;
    }

    public override void Execute()
    {
    }

    protected override string BuildRequestXml()
    {
        throw new InvalidOperationException("The subscribed data is not requested.");
    }

    protected override void ProcessResponse(string message)
    {
        try
        {
            TransactionResponse response = GetSchemaTransformer().CreateTransactionResponseFromXml(message);
            response.CommunicationReference = asyncResult.GetCommunicationReference();
            asyncResult.ForwardTransaction(response);
        }
        catch (Exception exception)
        {
            ProcessException(exception);
        }
    }

    protected override void ProcessException(Exception exception)
    {
        GetLogger()?.LogException(exception);
    }
}
