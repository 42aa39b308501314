/*
 * Runs one connect operation against an FDT communication object. PrepareConnectRequest loads the
 * schema transformer for the requested protocol, formats the protocol id, can fall back from HART
 * FSK to basic HART, and builds the connect-request XML. SendConnectRequest then passes that XML,
 * the device address and the protocol id to the communication object. ProcessConnectResponse turns
 * the reply XML into either a completed ConnectResponse or a forwarded exception. Prepare has to
 * succeed before Send and Process, because both read the state it stores, and Release clears the
 * abort callback and the transformer again.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;

using Fdt;
using Fdt.Communication;
using Ralronex.Fdt100;
using MelmeNix.DtmInterop;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

using MelmeNix.Runtime.Utilities.Fdt1;
using Fdt.Transformers;
using CommunicationError = Fdt.Communication.CommunicationError;

internal sealed class ConnectAsyncResult :
  PendingAsyncResult<ConnectRequest, ConnectResponse>
{
  readonly IInteropLogger logger;

  /// <summary>
  /// When true, PrepareConnectRequest checks the protocols the communication object supports and
  /// may switch the request from HART FSK to basic HART.
  /// </summary>
  readonly bool fCheckForHartFsk;

  /// <summary>
  /// Protocol GUID in "d" format (hyphenated, no braces), upper-cased. CheckSupportedBusProtocol
  /// may overwrite it.
  /// </summary>
  String? protocolIdText;

  String? topologyConnectRequest;   // Connect-Request XML of topology
  AbortCallback? abortCallback;

  readonly String operatingItemId;   // Operating Service001 Item-Id

  FdtCommunicationSchemaTransformer? fdtCommunicationSchemaTransformer;


  public ConnectAsyncResult(
    AsyncCallback? callback, Object? state, ConnectRequest request,
    String operatingItemId, AbortCallback? abortCallback, IInteropLogger logger, Boolean fCheckForHartFsk) : base(callback, state, request)
  {
    this.logger = logger;
    this.fCheckForHartFsk = fCheckForHartFsk;

    this.SetConnectAbortCallback(abortCallback);
    this.operatingItemId = operatingItemId;

  }

  public AbortCallback? GetAbortCallback()
  {
    return (this.abortCallback);
  }

  void SetConnectAbortCallback(AbortCallback? value)
    => this.abortCallback = value;

  public String GetDeviceAddress() => this.operatingItemId;

  public FdtCommunicationSchemaTransformer? GetSchemaTransformer() => this.fdtCommunicationSchemaTransformer;

  void SetSchemaTransformer(FdtCommunicationSchemaTransformer? value)
    => this.fdtCommunicationSchemaTransformer = value;

  public Boolean PrepareConnectRequest(IFdtTransformerManager transformerManager, IFdtCommunication commObject)
  {
    if (transformerManager == null)
    {
      throw new ArgumentNullException("transManager");
    }

    // The transformer is loaded once per instance, so a second call before Release throws instead
    // of replacing it.
    if (this.GetSchemaTransformer() != null)
    {
      throw new InvalidOperationException("Transformation files are already loaded");
    }

    try
    {
      this.SetSchemaTransformer(transformerManager.GetFdtCommunicationSchemaTransformer(this.InputData.ProtocolId));
      // This is set before the HART check so that the check can replace it with the basic-HART id.
      this.protocolIdText = this.InputData.ProtocolId.ToString("d").ToUpperInvariant();

      // This runs before the XML is built, so a HartProtocol value changed here is already in
      // topologyConnectRequest.
      if (this.fCheckForHartFsk == true)
      {
        this.CheckSupportedBusProtocol(commObject);
      }

      this.topologyConnectRequest = TransformerXmlHelper.ProcessXml(this.GetSchemaTransformer()!.CreateConnectRequestXml(this.InputData));
    }
    catch (Exception e)
    {
      this.logger?.LogException(e);

      // Create a new exception in order to let the topology node know more about the reason of the error.
      // Since we should wrap all exceptions to avoid proprietary exceptions on non FDT API level.
      ForwardException(new FdtOperationFailedException(ResourceMessages.GetLocalizedText072(), e));

      // Callers only get false here; the failure itself has been handed to the result through
      // ForwardException.
      return false;
    }

    return true;
  }

  public void Release()
  {
    // After this, PrepareConnectRequest can load a transformer again.
    this.SetConnectAbortCallback(null);
    this.SetSchemaTransformer(null);
  }

  public Boolean SendConnectRequest(IFdtCommunication commObject, IFdtCommunicationEvents commEvents )
  {
    this.logger?.LogXml(MelmeNix.Runtime.Messages.CM_ClassicFdtOperationConnectRequestReceived, this.topologyConnectRequest);

    Boolean fResult;

    try
    {
      // A refusal (false) and an exception both end in a false return, but they forward different
      // exception types.
      fResult = commObject.ConnectRequest(commEvents, this.GetDeviceAddress(), this.protocolIdText, this.topologyConnectRequest);

      if (fResult == false)
      {
        this.logger?.LogInfo("FDT Communication interface not connected correctly.");
        ForwardException(
          new FdtConnectRefusedException(ResourceMessages.GetLocalizedText070()));
      }

    }
    catch (Exception e)
    {
      fResult = false;

      this.logger?.LogException(e);

      ForwardException(
        new FdtOperationFailedException(
          String.Format(CultureInfo.InvariantCulture, ResourceMessages.GetLocalizedText069(), MethodInfo.GetCurrentMethod()!.Name), e));
    }

    return (fResult);
  }


  public void ProcessConnectResponse(String topologyConnectResponseXml)
  {
    try
    {
      // If PrepareConnectRequest did not succeed, the transformer is null, and the resulting
      // exception is caught below and forwarded as FdtOperationFailedException.
      if (this.GetSchemaTransformer()!.IsCommunicationError(topologyConnectResponseXml))
      {
        CommunicationError communicationError = this.GetSchemaTransformer()!.CreateCommunicationErrorFromXml(topologyConnectResponseXml);

        var ex = new FdtCommunicationErrorException(ResourceMessages.GetLocalizedText062())
        {
          OccuredError = communicationError
        };

        logger?.LogDataType(Fdt.Messages.CM_ClassicFdtOperationAnswerReceived, communicationError);
        ForwardException(ex);
      }
      else
      {
        ConnectResponse connectResponse = this.GetSchemaTransformer()!.CreateConnectResponseFromXml(topologyConnectResponseXml);

        // This is the only path that completes the result with a value; every other path forwards
        // an exception.
        SetComplete(connectResponse);
      }
    }
    catch (Exception e)
    {
      this.logger?.LogException(e);

      var ex = new FdtOperationFailedException(ResourceMessages.GetLocalizedText068(), e);

      ForwardException(ex);
    }
  }

  void CheckSupportedBusProtocol(IFdtCommunication commObject)
  {
    if (this.InputData == null || commObject == null)
    {
      return;
    }

    try
    {
      var supportedProtocols = XmlFunctions.GetBusProtocolsAs(commObject.GetSupportedProtocols());

      // Only acts when the request asks for HART FSK and none of the supported protocols is HART
      // FSK.
      if (HartOperations.IsHartFsk(this.InputData.ProtocolId) == true)
      {
        if (supportedProtocols.Any(HartOperations.IsHartFsk) == false)
        {
          // The property is looked up by reflection, so request types without a writable
          // HartProtocol property are left unchanged.
          var hartProtProperty = this.InputData.GetType().GetProperty("HartProtocol");

          if (hartProtProperty != null)
          {
            if (hartProtProperty.CanWrite && HartOperations.IsHartFsk((Guid)hartProtProperty!.GetValue(this.InputData)!))
            {
              // The request and protocolIdText are both switched to basic HART so that the XML and
              // the sent protocol id agree.
              hartProtProperty.SetValue(this.InputData, HartOperations.HartBasic);
              this.protocolIdText = HartOperations.HartBasic.ToString("d").ToUpperInvariant();
            }
          }
        }
      }
    }
    catch
    {
      // Since function is not mandatory we can ignore
    }
  }
}
