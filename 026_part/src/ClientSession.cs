using System;
using Fdt;
using Fdt.Communication;
using Fdt.Transformers;

/// <summary>
/// An open connection of an FDT 2 client over the FDT 1.2 channel: what its completed connect brought (communication
/// reference, protocol, transformer, abort callback) and whether it is being closed.
/// </summary>
internal sealed class ClientSession
{
    private readonly ConnectAsyncResult connect;
    private readonly Guid communicationReference;
    private bool completed;

    public ClientSession(ConnectAsyncResult connect)
    {
        this.connect = connect;
        communicationReference = connect.WaitForResult().CommunicationReference;
    }

    public Guid GetCommunicationReference()
    {
        return communicationReference;
    }

    public Guid GetProtocolId()
    {
        return connect.InputData.ProtocolId;
    }

    public FdtCommunicationSchemaTransformer GetSchemaTransformer()
    {
        return connect.GetSchemaTransformer();
    }

    public AbortCallback GetAbortCallback()
    {
        return connect.GetAbortCallback();
    }

    /// <summary>True once a disconnect of the connection has begun.</summary>
    public bool IsCompleted()
    {
        return completed;
    }

    public void SetCompleted(bool value)
    {
        completed = value;
    }
}
