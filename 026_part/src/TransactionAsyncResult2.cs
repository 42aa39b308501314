/*
 * Carries out a single transaction for a TransactionAsyncResult node. BuildRequestXml produces the
 * request XML, adding FMS references for FF H1. ProcessResponse turns the reply into a
 * TransactionResponse that carries either the transformed result or a CommunicationError.
 * ProcessException and Execute create error responses instead. Each path stores a response and
 * marks the operation finished. ProcessResponse and ProcessException then report completion to the
 * node, and each response takes its Id from the request.
 */
using System;

using Fdt.Communication;

using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.Utilities;

using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;

/// <summary>
/// Does nothing more than forwarding the job to the actual operating item.
/// </summary>
internal sealed class TransactionAsyncResult2 : AsyncOperationBase
{
  /// <summary>
  /// Supplies the session GUID, client GUID and transaction id, and is notified when the operation
  /// completes.
  /// </summary>
  readonly TransactionAsyncResult  communicationNode;
  readonly TransactionRequest    transactionRequest;

  TransactionResponse?  transactionResponse;

  public TransactionAsyncResult2(TransactionAsyncResult communicationNode, ClientSession session, IInteropLogger? logger, TransactionRequest transactionRequest)
    : base(session, logger, null)
  {
    this.communicationNode = communicationNode;
    this.transactionRequest = transactionRequest;
  }

  public TransactionResponse? GetResponse()
  {
    return (this.transactionResponse);
  }

  public void SetResponse(TransactionResponse? value)
  {
    this.transactionResponse = value;
  }

  public override void Execute()
  {
    // If no response has arrived yet, a ClientTimeout error response is recorded; this method does
    // not notify the node.
    if (this.IsFinished() == false)
    {
      this.SetResponse(CreateTransactionError(CommunicationErrors.ClientTimeout, null));

      this.SetFinished(true);
    }
  }

  protected override String BuildRequestXml()
  {
    String xml = TransformerXmlHelper.ProcessXml(
      this.GetSchemaTransformer()!.CreateTransactionRequestXml(
        this.transactionRequest, this.GetCommunicationId()));
    
    // Only FF H1 FMS-message transactions get their communication id and FMS reference written
    // into the generated XML.
    if (this.GetProtocolId() == FFOperations.FFH1ProtocolId)
    {
      if (FFOperations.IsFmsTransactionType(this.transactionRequest, FFOperations.FMSMessage) == true)
      {
        var fmsReference = FFOperations.GetFmsCommunicationReference(this.transactionRequest);

        xml = FFOperations.SetReferencesInFdt1Xml(xml, this.GetCommunicationId(), fmsReference);
      }
    }

    return (xml);
  }

  protected override void ProcessResponse(String transactionResponseXml)
  {
    try
    {
      if (this.GetSchemaTransformer()!.IsCommunicationError(transactionResponseXml) == false)
      {
        this.SetResponse(this.GetSchemaTransformer()!.CreateTransactionResponseFromXml(transactionResponseXml));
        // The request Id is copied so the caller can match this response to its request.
        this.GetResponse()!.Id = this.transactionRequest.Id;

        this.SetFinished(true);

        // Only FF H1 clients get the session GUID as the communication reference; other protocols
        // keep what the transformer produced.
        if (communicationNode.GetClientGuid() == FFOperations.FFH1ProtocolId)
        {
          this.GetResponse()!.CommunicationReference = communicationNode.GetSessionGuid();
        }

        communicationNode.HandleOperationCompleted(this);
      }
      else
      {
        this.GetLogger()?.LogInfo(MelmeNix.Runtime.Messages.CM_ClassicFdtOperationConnectRequestReceived);

        CommunicationError communicationError = this.GetSchemaTransformer()!.CreateCommunicationErrorFromXml(transactionResponseXml);
        TransactionResponse response = this.GetSchemaTransformer()!.CreateEmptyTransactionResponse(this.transactionRequest);

        response.Id = this.transactionRequest.Id;
        // If no error object was created, the empty response is returned without error information
        // or reference.
        if (communicationError is not null)
        {
          response.CommunicationReference = communicationNode.GetSessionGuid();
          response.ErrorInformation = communicationError;
        }

        this.SetResponse(response);
        this.SetFinished(true);

        communicationNode.HandleOperationCompleted(this);
      }
    }
    catch (Exception e)
    {
      this.GetLogger()?.LogException(e);
      // A parsing or transformer failure becomes a CommunicationPacketProcessingFailed response.
      ProcessException(e);
    }
  }

  protected override void ProcessException(Exception e)
  {
    // The exception message is kept as the ErrorDescriptor of the error response.
    this.SetResponse(CreateTransactionError(CommunicationErrors.CommunicationPacketProcessingFailed, e.Message));

    this.SetFinished(true);

    communicationNode.HandleOperationCompleted(this);
  }

  TransactionResponse CreateTransactionError(CommunicationErrors innerCommErrEnum, String? descriptor)
  {
    // The error carries the node's transaction id.
    var communicationError = new CommunicationError(innerCommErrEnum, communicationNode.GetTransactionId()) { ErrorDescriptor = descriptor };

    TransactionResponse response = this.GetSchemaTransformer()!.CreateEmptyTransactionResponse(this.transactionRequest);
    response.Id = this.transactionRequest.Id;
    response.CommunicationReference = communicationNode.GetSessionGuid();
    response.ErrorInformation = communicationError;

    return (response);
  }

}
