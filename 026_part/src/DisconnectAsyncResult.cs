using System;
using Fdt;
using Fdt.Communication;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime.Utilities.Fdt1;
using Ralronex.Fdt100;

/// <summary>
/// Pending disconnect of one connection, passed on to the FDT 1.2 channel under its own invoke id
/// (<see cref="GetSessionId"/>) and completed by the channel's disconnect response or cancelled by its abort.
/// </summary>
internal sealed class DisconnectAsyncResult : PendingAsyncResult<DisconnectRequest, DisconnectResponse>
{
    private readonly string invokeId;
    private readonly ClientSession session;
    private readonly IInteropLogger logger;
    private bool cancelled;

    public DisconnectAsyncResult(DisconnectRequest request, AsyncCallback callback, object asyncState, string invokeId, ClientSession session, IInteropLogger logger)
        : base(callback, asyncState, request)
    {
        this.invokeId = invokeId;
        this.session = session;
        this.logger = logger;
    }

    public string GetSessionId()
    {
        return invokeId;
    }

    public ClientSession GetConnectionContext()
    {
        return session;
    }

    public Guid GetCommunicationReference()
    {
        return session.GetCommunicationReference();
    }

    public bool IsCancelled()
    {
        return cancelled;
    }

    /// <summary>Ends the wait without a response (the FDT 1.2 channel aborted the connection).</summary>
    public void Cancel()
    {
        cancelled = true;
        SetComplete(null);
    }

    /// <summary>Sends the disconnect to FDT 1.2; false (with the error forwarded) when the channel refused it or failed.</summary>
    public bool TryDisconnect(IFdtCommunication commObject)
    {
        try
        {
            string xml = TransformerXmlHelper.ProcessXml(session.GetSchemaTransformer().CreateDisconnectRequestXml(InputData));
            logger?.LogXml("DisconnectRequest", xml);
            if (commObject.DisconnectRequest(invokeId, xml))
            {
                return true;
            }

            ForwardException(new FdtOperationFailedException("The FDT 1.2 channel refused the disconnect request."));
        }
        catch (Exception e)
        {
            logger?.LogException(e);
            ForwardException(new FdtOperationFailedException("The disconnect request failed.", e));
        }

        return false;
    }

    public void HandleResponse(string message)
    {
        try
        {
            var transformer = session.GetSchemaTransformer();
            if (transformer.IsCommunicationError(message))
            {
                ForwardException(new FdtCommunicationErrorException("A communication error occurred.")
                {
                    OccuredError = transformer.CreateCommunicationErrorFromXml(message)
                });
                return;
            }

            SetComplete(transformer.CreateDisconnectResponseFromXml(message));
        }
        catch (Exception e)
        {
            logger?.LogException(e);
            ForwardException(new FdtOperationFailedException("The disconnect response could not be processed.", e));
        }
    }
}
