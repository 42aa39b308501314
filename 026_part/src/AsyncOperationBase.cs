/*
 * Base for one asynchronous request/response exchange over a client session: a subclass builds the
 * request XML, and the host later passes back either the response text or an exception. Each
 * exchange carries an invoke id, caches its built request, and keeps a finished flag that
 * subclasses set once a response or error is handled. Session values such as protocol id and
 * schema transformer are read from the session on each call.
 */
using Fdt;
using Fdt.Communication;
using Fdt.Datatypes;
using Fdt.Exceptions;
using Fdt.Transformers;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using System;

internal abstract class AsyncOperationBase
{
    public abstract void Execute();

    protected abstract string BuildRequestXml();

    protected abstract void ProcessResponse(string message);

    protected abstract void ProcessException(Exception exception);

    private readonly ClientSession processingAspects;
    private string message;
    private readonly string invokeId;
    private bool finished;
    private readonly IInteropLogger logger;

    protected AsyncOperationBase(ClientSession processingAspects, IInteropLogger logger, string invokeId = null)
    {
        // A caller-supplied invoke id is kept; otherwise a new one is generated, so every
        // operation has an id from construction on.
        this.invokeId = invokeId ?? Fdt1Helper.NewInvokeId();
        this.processingAspects = processingAspects ?? throw new ArgumentNullException(nameof(processingAspects));
        this.logger = logger;
    }

    public string GetInvokeId()
    {
        return invokeId;
    }

    public Guid GetCommunicationId()
    {
        return processingAspects.GetCommunicationReference();
    }

    public Guid GetProtocolId()
    {
        return processingAspects.GetProtocolId();
    }

    public bool IsFinished()
    {
        return this.finished;
    }

    protected void SetFinished(bool value)
    {
        this.finished = value;
    }

    protected FdtCommunicationSchemaTransformer GetSchemaTransformer()
    {
        return this.processingAspects.GetSchemaTransformer();
    }

    protected IInteropLogger GetLogger()
    {
        return this.logger;
    }

    public string GetRequestXml()
    {
        // Built on first call and cached, so repeated calls return the same string; a null result
        // is not cached and is rebuilt next time.
        return this.message ?? (this.message = BuildRequestXml());
    }

    public void HandleResponse(string value)
    {
        ProcessResponse(value);
    }

    public void HandleException(Exception exception)
    {
        ProcessException(exception);
    }
}
